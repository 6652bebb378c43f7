Option Strict On
Option Explicit On


Partial Public Class loadexamineekey

    '''<summary>
    '''Head1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
End Class
