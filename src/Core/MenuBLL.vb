Namespace Cylaza.Mediware.CAS.Core
    Public Class MenuBLL
        ' The rights (CMENU_UNIQUEID) that the user has in the hospital for a module and menu type.
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String, ByVal moduleCode As String, ByVal menuType As String, ByVal unusedText As String) As DataTable
            Return GetTable("SELECT cmenu_uniqueid FROM userright WHERE mh_code = @p0 AND user_code = @p1 AND module_code = @p2 AND menu_type = @p3", hoCode, userCode, moduleCode, menuType)
        End Function
    End Class
End Namespace
