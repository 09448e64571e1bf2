Namespace Cylaza.Mediware.CAS.Core
    Public Class ParameterSettingsBLL
        Public Function RetrieveparamData(ByVal hoCode As String) As DataTable
            ' Per-hospital allocation switches; OpenBillTests sets ipc_alloc_defadvsel to 'Y' to
            ' tick every advance.
            Return SqlHelper.Query("SELECT ipc_allocsettlementpopup, ipc_alloc_defadvsel FROM ipparam WHERE mh_code = @ho", "ho", hoCode)
        End Function
    End Class
End Namespace
