Namespace Cylaza.Mediware.CAS.Core
    Public Class HospitalBLL
        Public Function Retrieve(ByVal hospitalCriteria As Criteria) As List(Of HospitalDto)
            Dim hospitals As New List(Of HospitalDto)
            ' hospitalCriteria is ignored: one HospitalDto per hospital row, in mh_code order,
            ' carrying only mhn_decimal.
            For Each row As DataRow In SqlHelper.Query("SELECT mhn_decimal FROM hospital ORDER BY mh_code").Rows
                hospitals.Add(New HospitalDto With {.HospitalDecimal = CInt(row("mhn_decimal"))})
            Next
            Return hospitals
        End Function
    End Class
End Namespace
