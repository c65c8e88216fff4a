Option Strict On
Option Explicit On


Partial Public Class About

    '''<summary>
    '''aboutus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents aboutus As Global.System.Web.UI.HtmlControls.HtmlTableCell
End Class
