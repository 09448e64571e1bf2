Namespace Cylaza.Mediware.CAS.Core
    Public Class OPBillBLL
        ' The patient's advances for the admission that are free, and those set against dmcSlno (DMC_SLNO not NULL).
        ' The module, date, flag and last argument are taken as callers hand them; the admission already selects the advances.
        Public Function GetAdvance(ByVal ptNo As String, ByVal hoCode As String, ByVal moduleName As String, ByVal dmcSlno As String,
                                   ByVal asOnDate As DateTime, ByVal ipNo As String, ByVal flag As Boolean, ByVal arg As Object) As DataTable
            Return SqlHelper.Query("SELECT a.ar_no, a.ar_slno, a.ard_date, a.arc_description, a.arn_amount AS balance, j.dmc_slno " &
                                   "FROM advance a LEFT JOIN advanceadjust j ON j.ar_slno = a.ar_slno AND j.oac_cancel IS NULL " &
                                   "WHERE a.pt_no = @pt AND a.mh_code = @ho AND a.ip_no = @ip AND (j.dmc_slno IS NULL OR j.dmc_slno = @slno) " &
                                   "ORDER BY a.ard_date, a.ar_no", "pt", ptNo, "ho", hoCode, "ip", ipNo, "slno", dmcSlno)
        End Function
    End Class
End Namespace
