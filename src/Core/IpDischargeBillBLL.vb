Namespace Cylaza.Mediware.CAS.Core
    Public Class IpDischargeBillBLL
        ' "N" until the bill's insurance claim has been submitted.
        Public Function GetSubmissionStatus(ByVal dmcSlno As String) As String
            Return If(SqlHelper.Scalar("SELECT dmc_claimsubmitted FROM dischargebill WHERE dmc_slno = @slno", "slno", dmcSlno), "N").ToString()
        End Function
    End Class
End Namespace
