Imports WebExam.DAL

Namespace BLL
    ''' <summary>练习：作者把自己的一份试卷放到一个科目中供人练习（内容的一种，网址在 link）；试卷的文件复制到 data/exercise/内容编号/。</summary>
    Public Class Exercise
        ''' <summary>userId 把试卷 paperId 加为科目 subjectId 中的练习，link 为其网址；不是自己的试卷或科目不存在时返回 False，msg 说明原因。</summary>
        Public Shared Function add(ByVal userId As String, ByVal paperId As Long, ByVal subjectId As Long, ByRef link As String, ByRef msg As String) As Boolean
            Dim p As PaperSystem = PaperSystem.getInstance(paperId)
            ' The paper must exist and belong to userId, and the subject must exist; each failure
            ' gives the same message.
            If p Is Nothing OrElse p.userId <> userId OrElse SubjectSystem.getInstance(subjectId) Is Nothing Then
                msg = Resources.globalization.objnotexist
                Return False
            End If
            ' The content row is created first because its new id names both the folder and the
            ' link.
            Dim id As Long = ContentTable.add(Content.contentEnum.myExercise, userId, p.title, subjectId, Content.newStatus(subjectId))
            Dim target As String = Common.Configuration.folder("exercise", CStr(id))
            ' Only files directly in the paper folder are copied, keeping their names; subfolders
            ' are not.
            For Each f As String In IO.Directory.GetFiles(p.folder)
                IO.File.Copy(f, IO.Path.Combine(target, IO.Path.GetFileName(f)))
            Next
            ' The link points at the default paper file name inside the copied folder.
            link = "/data/exercise/" & id & "/" & BelvoTia.TestPaperSystem.ePaper.defaultPaperFileName
            ContentTable.setLink(id, link)
            Return True
        End Function
    End Class
End Namespace
