Namespace DAL
    ''' <summary>用户组表 user_group，见 schema.sql。</summary>
    Public Class UserGroupTable
        ''' <summary>owner 的用户组：groupId、members（以逗号分隔的成员），按组号排列。</summary>
        Friend Shared Function groups(ByVal owner As String) As DataTable
            ' Each user_group row is one membership, so grouping folds a group into a single row.
            ' A group with no rows does not appear.
            Return Db.Table("SELECT groupId, GROUP_CONCAT(userId ORDER BY userId SEPARATOR ',') AS members FROM user_group WHERE owner=@p0 GROUP BY groupId ORDER BY groupId", owner)
        End Function

        ''' <summary>建 owner 的用户组，成员为 members，返回组号。</summary>
        Friend Shared Function add(ByVal owner As String, ByVal members As IEnumerable(Of String)) As Long
            ' The next id is the highest across all owners plus one, for example 41 becomes 42, or
            ' 1 when the table is empty. If members is empty, the id is returned but no row
            ' exists, so isMine is False for it.
            Dim groupId As Long = CLng(Db.Scalar("SELECT IFNULL(MAX(groupId),0)+1 FROM user_group"))
            For Each m As String In members
                ' INSERT IGNORE skips key conflicts, such as a repeated member, instead of
                ' failing.
                Db.Execute("INSERT IGNORE INTO user_group (groupId, owner, userId) VALUES (@p0, @p1, @p2)", groupId, owner, m)
            Next
            Return groupId
        End Function

        Friend Shared Sub delete(ByVal owner As String, ByVal groupId As Long)
            ' Matching on owner as well means a group can only be removed by its owner.
            Db.Execute("DELETE FROM user_group WHERE owner=@p0 AND groupId=@p1", owner, groupId)
        End Sub

        ''' <summary>用户组 groupId 存在且属于 owner。</summary>
        Friend Shared Function isMine(ByVal owner As String, ByVal groupId As Long) As Boolean
            Return CInt(Db.Scalar("SELECT COUNT(*) FROM user_group WHERE owner=@p0 AND groupId=@p1", owner, groupId)) > 0
        End Function
    End Class
End Namespace
