Namespace Cylaza.Mediware.CAS.Domain
    Public Class InsuranceBLL
        ''' <summary>
        ''' The configured period range of insurance requests, in column INC_PERIODRANGE.
        ''' </summary>
        Public Function GetInsurancePeriodRange() As DataTable
            Return GetTable("SELECT INC_PERIODRANGE FROM INS_CONFIG")
        End Function

        ''' <summary>
        ''' The menus at menuUrl in the module that the user (hospital and user code) holds the
        ''' right on, with MenuId, MenuGroupId and MenuUrl. An empty menuGroupId takes every group.
        ''' </summary>
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String, ByVal moduleCode As String, ByVal rightType As String, ByVal menuGroupId As String, ByVal menuUrl As String) As DataTable
            Return GetTable("SELECT m.MenuId, m.MenuGroupId, m.MenuUrl FROM MENU_MASTER m " &
                            "INNER JOIN USER_MENU_RIGHTS r ON r.MenuId = m.MenuId " &
                            "WHERE r.HoCode = @p0 AND r.UserCode = @p1 AND m.ModuleCode = @p2 AND r.RightType = @p3 " &
                            "AND (@p4 = '' OR m.MenuGroupId = @p4) AND m.MenuUrl = @p5",
                            hoCode, userCode, moduleCode, rightType, menuGroupId, menuUrl)
        End Function
    End Class
End Namespace
