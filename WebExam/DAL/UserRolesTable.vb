Namespace DAL
    ''' <summary>用户角色表。</summary>
    Public Class UserRolesTable
        ''' <summary>角色。没有角色的用户是学生。同一角色的别名与之同值。</summary>
        Public Enum RoleEnumData
            学生 = 0
            systemAdmin = 1
            departmentManager = 2
            teacher = 3
            testManager = 4
            cmsManager = 5
            guest = 6
            User = 7
            Paper = 8
            ''' <summary>
            ''' Aliases share the stored integer: partAdmin and Department are 2, examiner is 3,
            ''' StoreAdmin and Course are 4, CMSAdmin is 5.
            ''' </summary>
            partAdmin = departmentManager
            Department = departmentManager
            examiner = teacher
            StoreAdmin = testManager
            Course = testManager
            CMSAdmin = cmsManager
        End Enum

        ''' <summary>用户的一个角色及其范围。</summary>
        Public Class UserRoleData
            Public Property userId As String
            Public Property role As RoleEnumData
            Public Property rangeId As Long
        End Class

        ''' <summary>
        ''' The role column holds the integer, which is cast back to the enum. A user with no rows
        ''' gets an empty list.
        ''' </summary>
        Friend Shared Function getRoles(ByVal userId As String) As List(Of UserRoleData)
            Dim list As New List(Of UserRoleData)
            For Each r As DataRow In Db.Table("SELECT role, rangeId FROM user_roles WHERE userId=@p0 ORDER BY role, rangeId", userId).Rows
                list.Add(New UserRoleData With {.userId = userId, .role = CInt(r("role")), .rangeId = CLng(r("rangeId"))})
            Next
            Return list
        End Function

        Friend Shared Function getRoleUsers(ByVal role As RoleEnumData, ByVal rangeId As Long) As List(Of UserRoleData)
            Dim list As New List(Of UserRoleData)
            ' rangeId must match exactly; rows for the same role in other ranges are not returned.
            For Each r As DataRow In Db.Table("SELECT userId FROM user_roles WHERE role=@p0 AND rangeId=@p1 ORDER BY userId", CInt(role), rangeId).Rows
                list.Add(New UserRoleData With {.userId = r("userId"), .role = role, .rangeId = rangeId})
            Next
            Return list
        End Function

        Friend Shared Sub addRole(ByVal userId As String, ByVal role As RoleEnumData, ByVal rangeId As Long)
            ' The role is stored as its integer. INSERT IGNORE skips a key conflict, such as a
            ' role and range the user already holds.
            Db.Execute("INSERT IGNORE INTO user_roles (userId, role, rangeId) VALUES (@p0, @p1, @p2)", userId, CInt(role), rangeId)
        End Sub

        Friend Shared Function removeRole(ByVal userId As String, ByVal role As RoleEnumData, ByVal rangeId As Long) As Boolean
            ' True only when a matching row was deleted.
            Return Db.Execute("DELETE FROM user_roles WHERE userId=@p0 AND role=@p1 AND rangeId=@p2", userId, CInt(role), rangeId) > 0
        End Function
    End Class

End Namespace
