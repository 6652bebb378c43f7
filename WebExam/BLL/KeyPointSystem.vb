Imports WebExam.BLL.User
Imports WebExam.DAL

Namespace BLL
    ''' <summary>
    ''' 一个科目的知识点：由能管理该科目的人添加、改名和删除；不能时 msg 为原因（科目不存在、没有权限、知识点不存在）。
    ''' </summary>
    Public Class KeyPointSystem
        ''' <summary>
        ''' Every operation acts within this one subject.
        ''' </summary>
        Private ReadOnly subjectId As Long

        Public Sub New(ByVal subjectId As Long)
            Me.subjectId = subjectId
        End Sub

        Public Function append(ByVal roleUser As UserRoleSystem, ByVal keyPoint As String, ByRef msg As String) As Boolean
            ' Once the permission check passes, append reports success; this method does not look
            ' for an existing keypoint of the same name.
            If Not SubjectSystem.canManage(roleUser, subjectId, msg) Then Return False
            TestKeyWordTable.add(subjectId, keyPoint)
            Return True
        End Function

        Public Function update(ByVal roleUser As UserRoleSystem, ByVal keyPointId As Long, ByVal keyPoint As String, ByRef msg As String) As Boolean
            ' AndAlso short-circuits, so rename runs only after the permission check passes. Its
            ' Boolean result then decides between success and the not-found message.
            Return SubjectSystem.canManage(roleUser, subjectId, msg) AndAlso found(TestKeyWordTable.rename(subjectId, keyPointId, keyPoint), msg)
        End Function

        ''' <summary>删除知识点；试题不再属于它。</summary>
        Public Function delete(ByVal roleUser As UserRoleSystem, ByVal keyPointId As Long, ByRef msg As String) As Boolean
            ' Same pattern as update: no delete happens without permission, and False from delete
            ' becomes the not-found message.
            Return SubjectSystem.canManage(roleUser, subjectId, msg) AndAlso found(TestKeyWordTable.delete(subjectId, keyPointId), msg)
        End Function

        ''' <summary>知识点在本科目中（done）；否则 msg 为“对象不存在”。</summary>
        Private Shared Function found(ByVal done As Boolean, ByRef msg As String) As Boolean
            ' msg is set only on failure.
            If Not done Then msg = Resources.globalization.objnotexist
            Return done
        End Function
    End Class
End Namespace
