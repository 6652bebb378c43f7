Imports WebExam.BLL.User
Imports WebExam.DAQ

Namespace BLL
    ''' <summary>
    ''' 科目的题库用户：题库不开放（testSecure）时，除管理者外只有他们能使用题库。由能管理该科目的人添加和删除；
    ''' 不能时 msg 为原因（科目不存在、没有权限、用户不存在）。
    ''' </summary>
    Public Class StoreUsers
        Public Shared Function addUser(ByVal roleUser As UserRoleSystem, ByVal subjectId As Long, ByVal userId As String, ByRef msg As String) As Boolean
            ' canManage checks that the subject exists before checking the doer's right to manage
            ' it, and sets msg on either failure.
            If Not SubjectSystem.canManage(roleUser, subjectId, msg) Then Return False
            Dim user As UserRoleSystem = UserRoleSystem.getInstance(userId)
            If user Is Nothing Then
                msg = Resources.globalization.userIsNotExsits
                Return False
            End If
            ' The id stored is the one from the found user record, not the raw argument.
            StoreUsersTable.add(subjectId, user.userId)
            Return True
        End Function

        Public Shared Function deleteUser(ByVal roleUser As UserRoleSystem, ByVal subjectId As Long, ByVal userId As String, ByRef msg As String) As Boolean
            If Not SubjectSystem.canManage(roleUser, subjectId, msg) Then Return False
            ' No user lookup is made before deleting, unlike addUser; only the manage check can
            ' make this return False.
            StoreUsersTable.delete(subjectId, userId)
            Return True
        End Function
    End Class
End Namespace
