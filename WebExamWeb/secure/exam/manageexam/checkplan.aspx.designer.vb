Option Strict On
Option Explicit On

Partial Public Class checkplan

    '''<summary>
    '''lbtotal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtotal As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblpaper control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblpaper As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''endcheck control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents endcheck As Global.System.Web.UI.WebControls.Button
End Class
