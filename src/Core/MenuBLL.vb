Namespace Cylaza.Mediware.CAS.Core
    Public Class MenuBLL
        ' The user's menu rights (CMENU_UNIQUEID) in a module of a hospital.
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String,
                                        ByVal moduleName As String, ByVal menuType As String, ByVal parentMenu As String) As DataTable
            ' Only hospital, user and module filter the rows; userName, menuType and parentMenu
            ' are accepted but do not change the result.
            Return SqlHelper.Query("SELECT cmenu_uniqueid FROM usermenu WHERE mh_code = @ho AND us_code = @us AND cmenu_module = @module",
                                   "ho", hoCode, "us", userCode, "module", moduleName)
        End Function
    End Class
End Namespace
