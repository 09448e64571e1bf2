Namespace Cylaza.Mediware.CAS.Domain
    ' One row of a discharge bill's payee allocation: a customer's credit (DMC_CACR "R") or the patient's payable ("C").
    Public Class DisbillpayeeallocDto
        Public Property CN_CODE As String
        ''' <summary>
        ''' Empty text is stored as NULL by the save; the same holds for DPC_EMPCODE and HIC_SLNO.
        ''' </summary>
        Public Property CU_CODE As String
        ''' <summary>
        ''' A bill is restored on delete only from its 'C' row.
        ''' </summary>
        Public Property DMC_CACR As String
        Public Property DMC_SLNO As String
        ''' <summary>
        ''' The save ignores this and numbers the rows itself; the delete uses it to find the
        ''' allocation.
        ''' </summary>
        Public Property DP_NO As String
        Public Property DPC_FINYEAR As String
        Public Property DPC_SLNO As String
        Public Property DPD_DATE As DateTime
        Public Property DPD_EDDATE As DateTime
        Public Property DPN_CREDIT As Decimal
        Public Property DPN_PTPAYABLE As Decimal
        ''' <summary>
        ''' Rows are loaded back in this order.
        ''' </summary>
        Public Property DPN_ROWSLNO As Integer
        Public Property IP_NO As String
        Public Property MH_CODE As String
        Public Property PT_NO As String
        Public Property US_CODE As String
        Public Property DPC_EMPCODE As String
        ''' <summary>
        ''' Saved as "N" when Nothing.
        ''' </summary>
        Public Property DPC_STAFFCREDIT As String
        Public Property HIC_SLNO As String
    End Class
End Namespace
