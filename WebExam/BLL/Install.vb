Imports System.IO
Imports WebExam.DAL

Namespace BLL
    ''' <summary>安装：建立数据库结构、顶层部门、顶层科目（科目树页只显示第一个顶层科目）与系统管理员 system。</summary>
    Public Class Install
        ''' <summary>system 首次登录的密码（README 写明；登录后在“修改密码”中更改）。</summary>
        Friend Const systemPassword As String = "system"

        ''' <summary>在数据库上执行 schema.sql，并在没有时建立顶层部门、顶层科目和 system（对全部范围的系统管理员）。可重复执行。</summary>
        Public Shared Sub InstallApplication()
            ' The schema is read from an embedded resource and executed as one batch on every run.
            Using s As Stream = GetType(Install).Assembly.GetManifestResourceStream("WebExam.schema.sql"), reader As New StreamReader(s)
                Db.Execute(reader.ReadToEnd())
            End Using
            ' Each insert is guarded by a count, so running again adds no second department,
            ' subject or system user.
            If CLng(Db.Scalar("SELECT COUNT(*) FROM department")) = 0 Then
                Db.Execute("INSERT INTO department (parentId, departName) VALUES (0, @p0)", "本单位")
            End If
            If CLng(Db.Scalar("SELECT COUNT(*) FROM subject")) = 0 Then
                Db.Execute("INSERT INTO subject (parentId, subjectName) VALUES (0, @p0)", "全部科目")
            End If
            If CLng(Db.Scalar("SELECT COUNT(*) FROM users WHERE userId='system'")) = 0 Then
                ' The administrator is placed in the top-level department with the smallest id.
                Dim departId As Long = CLng(Db.Scalar("SELECT MIN(departId) FROM department WHERE parentId=0"))
                Db.Execute("INSERT INTO users (userId, password, userName, departId) VALUES ('system', @p0, @p1, @p2)", systemPassword, "系统管理员", departId)
                ' Role scope 0 with systemAdmin is what gives the account the full range.
                UserRolesTable.addRole("system", UserRolesTable.RoleEnumData.systemAdmin, 0)
            End If
        End Sub
    End Class
End Namespace
