Namespace Cylaza.Mediware.CAS.Domain
    ' A patient advance set against a discharge bill.
    Public Class DisbillpayeeAdvanceDto
        Public Property AR_SLNO As String
        Public Property OAC_AMOUNT As Decimal
        Public Property OAC_CANCEL As String
        Public Property OAC_MHCODE As String
    End Class
End Namespace
