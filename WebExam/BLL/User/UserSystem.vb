Imports MySqlConnector
Imports WebExam.DAL

Namespace BLL.User
    ''' <summary>
    ''' 一个用户的资料。管理用户的人（doer）须能管理用户所在的部门（见 DepartmentSystem.canManage）。
    ''' </summary>
    Public Class UserSystem
        ''' <summary>
        ''' A snapshot of the users row taken by getInstance. The update methods write to the
        ''' database only, so this row and the properties below keep their values from before the
        ''' update.
        ''' </summary>
        Private ReadOnly row As DataRow

        Private Sub New(ByVal row As DataRow)
            Me.row = row
        End Sub

        ''' <summary>用户不存在时返回 Nothing。</summary>
        Public Shared Function getInstance(ByVal userId As String) As UserSystem
            ' SELECT * loads every column, so field can reach question, answer, password and
            ' checkCode as well as the properties.
            Dim t As DataTable = Db.Table("SELECT * FROM users WHERE userId=@p0", userId)
            If t.Rows.Count = 0 Then Return Nothing
            Return New UserSystem(t.Rows(0))
        End Function

        ''' <summary>字段的值；空值为 Nothing。</summary>
        Friend Function field(ByVal name As String) As Object
            ' A database null becomes Nothing. Callers depend on this: CStr gives Nothing, and a
            ' Date conversion gives Date.MinValue.
            Return If(IsDBNull(row(name)), Nothing, row(name))
        End Function

        Private ReadOnly Property userId As String
            Get
                Return row("userId")
            End Get
        End Property

        Public ReadOnly Property userName As String
            Get
                Return field("userName")
            End Get
        End Property

        Public ReadOnly Property userBirthday As Date
            Get
                ' A null birthday reads back as Date.MinValue, the same value dateOrNull turns
                ' into NULL on save. This lets an unfilled date make the round trip.
                Return field("birthday")
            End Get
        End Property

        Public ReadOnly Property userEmail As String
            Get
                Return field("email")
            End Get
        End Property

        Public ReadOnly Property userIsMan As Boolean
            Get
                Return CBool(row("isMan"))
            End Get
        End Property

        Public ReadOnly Property userDepartmentId As Long
            Get
                Return row("departId")
            End Get
        End Property

        ''' <summary>用户正处在锁定的考试状态（由“解锁用户”解除）。</summary>
        Public ReadOnly Property lockedExamState As Boolean
            Get
                ' Unlike the properties that use field, this reads the column directly and
                ' converts it with CBool.
                Return CBool(row("lockedExamState"))
            End Get
        End Property

        ''' <summary>用户的阅卷任务：他做阅卷人、阅卷未结束的考试（列 examId）。</summary>
        Public Function myCheckTask() As MySqlDataReader
            ' The caller receives an open data reader and is responsible for disposing of it.
            Return DAQ.CheckerGroupTable.myExams(userId)
        End Function

        ''' <summary>本人修改资料：所在部门允许自己修改资料时才能改。</summary>
        Public Function upBaseInfoByself(ByVal realName As String, ByVal isMan As Boolean, ByVal birthday As Date, ByVal email As String, ByRef msg As String) As Boolean
            ' A department that cannot be found gives nopower, the same message as a department
            ' that forbids self-editing.
            Dim d As DepartmentSystem = DepartmentSystem.getInstance(userDepartmentId)
            If d Is Nothing OrElse Not d.selfModifyProfile Then
                msg = Resources.globalization.nopower
                Return False
            End If
            Return upBaseInfo(realName, isMan, birthday, email)
        End Function

        Public Function upBaseInfoByManager(ByVal doer As UserRoleSystem, ByVal realName As String, ByVal isMan As Boolean, ByVal birthday As Date, ByVal email As String, ByRef msg As String) As Boolean
            ' canManage fills msg when it refuses, and AndAlso then skips the update.
            Return DepartmentSystem.canManage(doer, userDepartmentId, msg) AndAlso upBaseInfo(realName, isMan, birthday, email)
        End Function

        Private Function upBaseInfo(ByVal realName As String, ByVal isMan As Boolean, ByVal birthday As Date, ByVal email As String) As Boolean
            ' dateOrNull stores an unfilled birthday (Date.MinValue) as NULL.
            Return UserTable.update(userId, "userName=@p1, isMan=@p2, birthday=@p3, email=@p4", realName, isMan, dateOrNull(birthday), email)
        End Function

        ''' <summary>把用户移到部门 departId：doer 须能管理原部门和新部门。</summary>
        Public Function updatePartId(ByVal doer As UserRoleSystem, ByVal departId As Long, ByRef msg As String) As Boolean
            ' The order decides which message the caller sees: a missing target department is
            ' reported before any permission failure. The doer must be able to manage both the
            ' current department and the new one.
            Return DepartmentSystem.exists(departId, msg) AndAlso DepartmentSystem.canManage(doer, userDepartmentId, msg) AndAlso
                DepartmentSystem.canManage(doer, departId, msg) AndAlso UserTable.update(userId, "departId=@p1", departId)
        End Function

        Public Function resetPassword(ByVal doer As UserRoleSystem, ByVal newPassword As String, ByRef msg As String) As Boolean
            Return DepartmentSystem.canManage(doer, userDepartmentId, msg) AndAlso UserTable.update(userId, "password=@p1", newPassword)
        End Function

        ''' <summary>解除用户锁定的考试状态。</summary>
        Public Function UnlockUser(ByVal doer As UserRoleSystem, ByRef msg As String) As Boolean
            ' This statement binds no parameters, so the args array is empty.
            Return DepartmentSystem.canManage(doer, userDepartmentId, msg) AndAlso UserTable.update(userId, "lockedExamState=0")
        End Function

        ''' <summary>账号有效期：isLongTerm 时长期有效，否则到 expiredDate 为止。</summary>
        Public Function upExpiredDate(ByVal doer As UserRoleSystem, ByVal isLongTerm As Boolean, ByVal expiredDate As Date, ByRef msg As String) As Boolean
            ' The CType gives the If expression the type Date?, so Nothing becomes a null Date?
            ' and is written as NULL. Without it, If would infer Date and Nothing would become
            ' Date.MinValue.
            Return DepartmentSystem.canManage(doer, userDepartmentId, msg) AndAlso UserTable.update(userId, "lifeToDate=@p1", If(isLongTerm, Nothing, CType(expiredDate, Date?)))
        End Function

        ''' <summary>以找回密码邮件中的校验码设置新密码；校验码只能用一次。</summary>
        Public Function resetPasswordByMailCode(ByVal newPassword As String, ByVal checkCode As String, ByRef msg As String) As Boolean
            ' VB compares Nothing and "" as equal. The empty check stops an empty code from
            ' matching a user with no pending code.
            If String.IsNullOrEmpty(checkCode) OrElse checkCode <> CStr(field("checkCode")) Then
                msg = Resources.globalization.checkCodeError
                Return False
            End If
            ' The new password and the cleared checkCode are written in the same statement, so a
            ' mailed link works once.
            Return UserTable.update(userId, "password=@p1, checkCode=NULL", newPassword)
        End Function

        ''' <summary>由 doer（须能管理部门 departId）加一个用户；lifeToDate 为 Nothing 时长期有效。</summary>
        Public Shared Function AddUser(ByVal doer As UserRoleSystem, ByVal departId As Long, ByVal userId As String, ByVal password As String, ByVal email As String, ByVal question As String, ByVal answer As String,
                                       ByVal userName As String, ByVal birthday As Date, ByVal isMan As Boolean, ByVal lifeToDate As Date?, ByRef msg As String) As Boolean
            ' As in updatePartId, the existence check comes first, so a missing department is
            ' reported before a permission failure.
            Return DepartmentSystem.exists(departId, msg) AndAlso DepartmentSystem.canManage(doer, departId, msg) AndAlso
                createUser(departId, userId, password, email, question, answer, userName, birthday, isMan, lifeToDate, msg)
        End Function

        ''' <summary>自助注册：只能注册到开放自助注册的部门，账号有效期为部门的 selfRegEx 天（Nothing 为长期）。</summary>
        Public Shared Function register(ByVal departId As Long, ByVal userId As String, ByVal password As String, ByVal email As String, ByVal question As String, ByVal answer As String,
                                        ByVal userName As String, ByVal birthday As Date, ByVal isMan As Boolean, ByRef msg As String) As Boolean
            Dim d As DepartmentSystem = DepartmentSystem.getInstance(departId)
            If d Is Nothing OrElse Not d.selfReg Then
                msg = Resources.globalization.selfRegClosed
                Return False
            End If
            ' The expiry is counted from the moment of registration, time of day included; with
            ' selfRegEx = 30 it falls 30 days later. The CType(Nothing, Date?) keeps "no limit" as
            ' null, for the same reason as in upExpiredDate.
            Dim lifeToDate As Date? = If(d.selfRegEx.HasValue, Now.AddDays(d.selfRegEx.Value), CType(Nothing, Date?))
            Return createUser(departId, userId, password, email, question, answer, userName, birthday, isMan, lifeToDate, msg)
        End Function

        ''' <summary>
        ''' 由 doer 批量加用户 userIdPrefix &amp; startNo … userIdPrefix &amp; endNo；已加的用户名放入 addedUsers。
        ''' 有加不成的（如用户名已被使用）时返回 False，msg 为最后一个原因。
        ''' </summary>
        Public Shared Function addUsers(ByVal doer As UserRoleSystem, ByVal departId As Long, ByVal userIdPrefix As String, ByVal startNo As Integer, ByVal endNo As Integer, ByVal password As String,
                                        ByVal isMan As Boolean, ByVal lifeToDate As Date?, ByRef addedUsers As List(Of String), ByRef msg As String) As Boolean
            ' The department and the permission are checked once for the whole batch.
            If Not (DepartmentSystem.exists(departId, msg) AndAlso DepartmentSystem.canManage(doer, departId, msg)) Then Return False
            Dim ok As Boolean = True
            ' The range includes both ends and the numbers are not padded: prefix "stu" with 9 to
            ' 11 gives stu9, stu10, stu11. If startNo is greater than endNo, nothing is added and
            ' the method returns True. Users that are created stay created even when others fail.
            ' addedUsers must already be a list.
            For i As Integer = startNo To endNo
                ' Email, question, answer and name are Nothing, and birthday is Date.MinValue, so
                ' all five are stored as NULL.
                If createUser(departId, userIdPrefix & i, password, Nothing, Nothing, Nothing, Nothing, Date.MinValue, isMan, lifeToDate, msg) Then
                    addedUsers.Add(userIdPrefix & i)
                Else
                    ok = False
                End If
            Next
            Return ok
        End Function

        ''' <summary>由 doer（须能管理用户所在部门）删除用户及其角色。</summary>
        Public Shared Function delUser(ByVal doer As UserRoleSystem, ByVal userId As String, ByRef msg As String) As Boolean
            ' The user is loaded first so that permission is judged against the department the
            ' user is in now.
            Dim u As UserSystem = getInstance(userId)
            If u Is Nothing Then
                msg = Resources.globalization.userIsNotExsits
                Return False
            End If
            If Not DepartmentSystem.canManage(doer, u.userDepartmentId, msg) Then Return False
            UserTable.delUser(userId)
            Return True
        End Function

        ''' <summary>空日期（页面上未填）存为空值。</summary>
        Private Shared Function dateOrNull(ByVal d As Date) As Date?
            ' Date.MinValue is the marker for "not filled in".
            If d = Date.MinValue Then Return Nothing
            Return d
        End Function

        ''' <summary>用户名须合乎规则且未被使用。</summary>
        Private Shared Function createUser(ByVal departId As Long, ByVal userId As String, ByVal password As String, ByVal email As String, ByVal question As String, ByVal answer As String,
                                           ByVal userName As String, ByVal birthday As Date, ByVal isMan As Boolean, ByVal lifeToDate As Date?, ByRef msg As String) As Boolean
            ' The format is checked before the database lookup, so a badly formed name never
            ' triggers a query.
            If Not Membership.ValidatorUserId(userId) Then
                msg = Resources.globalization.userIdRegex
                Return False
            End If
            If getInstance(userId) IsNot Nothing Then
                ' The userIdUsed message receives the rejected name as {0}.
                msg = String.Format(Resources.globalization.userIdUsed, userId)
                Return False
            End If
            UserTable.addUser(userId, password, departId, email, question, answer, userName, dateOrNull(birthday), isMan, lifeToDate)
            Return True
        End Function
    End Class
End Namespace
