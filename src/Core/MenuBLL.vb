Namespace Cylaza.Mediware.CAS.Core
    Public Class MenuBLL
        ''The menu rights (CMENU_UNIQUEID) that a user holds in a module's menus of one type
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String,
                                        ByVal moduleCode As String, ByVal menuType As String, ByVal menuId As String) As DataTable
            Return GetDataTable("SELECT cmenu_uniqueid FROM usermenurights WHERE mh_code = :p0 AND us_code = :p1 AND cmenu_module = :p2 AND cmenu_type = :p3",
                                hoCode, userCode, moduleCode, menuType)
        End Function
    End Class
End Namespace
