Option Strict On
Option Explicit On


Public Class exam_index
    Inherits System.Web.UI.Page
End Class
Partial Public Class enterExam

    '''<summary>
    '''LL_ip 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LL_ip As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DataGrid1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid
End Class
