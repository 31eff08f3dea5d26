Namespace Cylaza.Mediware.CAS.Domain

    Public Class MenuBLL

        ''' <summary>The menus (CMENU_UNIQUEID) granted to the user in the module ("CM": the CRM).</summary>
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String, ByVal moduleCode As String, ByVal accessMode As String, ByVal menuGroup As String) As DataTable
            Return GetTable("SELECT M.CMENU_UNIQUEID FROM CRMUSERMENUS M JOIN CRMUSERS U ON U.US_CODE = M.US_CODE" &
                            " WHERE U.HO_CODE = @p0 AND M.US_CODE = @p1 AND M.MODULE_CODE = @p2", hoCode, userCode, moduleCode)
        End Function

    End Class

End Namespace
