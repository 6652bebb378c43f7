Option Strict On
Option Explicit On

Partial Public Class modul_MyManageTestStorage

    '''<summary>
    '''DropDownList1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改前請先將欄位宣告從設計工具檔案移動到程式碼後置檔案。
    '''</remarks>
    Protected WithEvents DropDownList1 As Global.System.Web.UI.WebControls.DropDownList
End Class
