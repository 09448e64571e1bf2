Namespace Cylaza.Mediware.CAS.Core
    Public Class SettingsBLL
        ' The financial year (April to March) that the date falls in, as "2026-2027".
        Public Function GetFinancialYear(ByVal day As DateTime) As String
            Dim startYear As Integer = If(day.Month >= 4, day.Year, day.Year - 1)
            Return startYear.ToString() + "-" + (startYear + 1).ToString()
        End Function
    End Class
End Namespace
