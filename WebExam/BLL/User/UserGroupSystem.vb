Imports WebExam.DAL

Namespace BLL.User
    ''' <summary>用户自己的用户组（我的用户组）：只有建组的人能看到、删除它，或把它的成员加为考生（ExamineeListSystem.examAddGroup）。</summary>
    Public Class UserGroupSystem
        ''' <summary>userId 的用户组：groupId、members（以逗号分隔的成员）。</summary>
        Public Shared Function myGroups(ByVal userId As String) As DataTable
            Return UserGroupTable.groups(userId)
        End Function

        ''' <summary>userId 用以逗号分隔的用户名 users 建一个用户组；有用户不存在时不建，返回 False，msg 为“用户不存在”。</summary>
        Public Shared Function addGroup(ByVal userId As String, ByVal users As String, ByRef msg As String) As Boolean
            ' Entries are split on commas and trimmed, so "a, b ,c" gives a, b, c. Duplicate names
            ' are kept as given.
            Dim members As String() = users.Split(","c).Select(Function(u) u.Trim()).ToArray()
            ' Every name is checked before anything is written, so the group is created whole or
            ' not at all. The first missing member stops the loop.
            For Each m As String In members
                If UserSystem.getInstance(m) Is Nothing Then
                    msg = Resources.globalization.userIsNotExsits
                    Return False
                End If
            Next
            UserGroupTable.add(userId, members)
            Return True
        End Function

        ''' <summary>userId 删除自己的用户组 groupId。</summary>
        Public Shared Sub deleteGroup(ByVal userId As String, ByVal groupId As Long)
            ' Both the owner and the group number go to the table call.
            UserGroupTable.delete(userId, groupId)
        End Sub
    End Class
End Namespace
