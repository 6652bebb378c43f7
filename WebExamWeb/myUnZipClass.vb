Imports ICSharpCode.SharpZipLib.Zip

Namespace Global.ICSharpCode.SharpZipLib.Zip
    ''' <summary>把 zip 解到文件夹中（上传压缩包的页面用）。</summary>
    Public Class myUnZipClass
        ''' <summary>把 zipStream 中的 zip 解到 targetDir（已有的同名文件被覆盖）。</summary>
        Public Sub UnZip(ByVal zipStream As IO.Stream, ByVal targetDir As String)
            Call New FastZip().ExtractZip(zipStream, targetDir, FastZip.Overwrite.Always, Nothing, Nothing, Nothing, True, False)
        End Sub
    End Class
End Namespace
