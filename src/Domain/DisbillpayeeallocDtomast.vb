Namespace Cylaza.Mediware.CAS.Domain
    ' A discharge bill's payee allocation: its rows, the advances it takes and the bill's new totals.
    Public Class DisbillpayeeallocDtomast
        ''' <summary>
        ''' Each entry becomes one payeealloc row, all under a single dp_no.
        ''' </summary>
        Public Property DisbillpayeeallocList As New List(Of DisbillpayeeallocDto)
        ''' <summary>
        ''' Linked to the bill on save; on delete each is marked cancelled with its OAC_CANCEL.
        ''' </summary>
        Public Property DisbillpayeeAdvance As New List(Of DisbillpayeeAdvanceDto)
        ''' <summary>
        ''' Set by the save only after its commit.
        ''' </summary>
        Public Property DPNO As String
        ''' <summary>
        ''' Recorded, together with MACHINE and the reason, when an allocation is deleted.
        ''' </summary>
        Public Property OSUSER As String
        Public Property MACHINE As String
        Public Property DMC_SLNO As String
        ''' <summary>
        ''' The hospital whose numbering the new dp_no follows.
        ''' </summary>
        Public Property MH_CODE As String
        Public Property DMD_DATE As DateTime
        Public Property DMN_ADVANCECH As Decimal
        Public Property DMN_CREDIT As Decimal
        Public Property DMN_FINALCREDIT As Decimal
        Public Property DMN_PTPAYABLE As Decimal
        Public Property DMN_FINALPTPAYABLE As Decimal
        Public Property DPN_TOTALAMT As Decimal
        Public Property DMN_SALESTAXCH As Decimal
        Public Property DMN_SALESTAXCR As Decimal
        Public Property DMN_CESSCH As Decimal
        Public Property DMN_CESSCR As Decimal
        Public Property DMC_ALLOCREMARKS As String
        Public Property DMC_INSCLAIM As String
        Public Property DMC_CACR As String
    End Class
End Namespace
