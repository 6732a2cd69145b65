Namespace Cylaza.Mediware.CAS.Domain

    Public Class MenuBLL

        ' The menus of one module that the user is granted in the hospital, a group's rows together.
        ' UserName and the last two arguments select nothing more here.
        Public Function GetUserMenuData(ByVal HoCode As Object, ByVal UserCode As Object, ByVal UserName As Object,
                                        ByVal ModuleCode As String, ByVal Mode As String, ByVal Filter As String) As DataTable
            Return GetTable("SELECT m.menu_group_id AS ""MenuGroupId"", m.menu_group AS ""MenuGroup"", m.menu_id AS ""MenuId"", " &
                            "m.menu_name AS ""MenuName"", m.menu_url AS ""MenuUrl"" FROM menu m " &
                            "JOIN user_menu u ON u.menu_id = m.menu_id " &
                            "WHERE u.ho_code = @p0 AND u.user_code = @p1 AND m.module_code = @p2 " &
                            "ORDER BY m.menu_group_id, m.menu_id", HoCode, UserCode, ModuleCode)
        End Function

    End Class

End Namespace
