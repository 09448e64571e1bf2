Namespace Cylaza.Mediware.CAS.Domain
    Public Class HospitalDto
        ''' <summary>
        ''' Filled from hospital.mhn_decimal by HospitalBLL.Retrieve.
        ''' </summary>
        Public Property HospitalDecimal As Integer
    End Class
End Namespace
