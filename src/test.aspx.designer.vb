Option Strict On
Option Explicit On

Partial Public Class test

    '''<summary>
    '''labelx control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents labelx As Global.System.Web.UI.HtmlControls.HtmlGenericControl
End Class
