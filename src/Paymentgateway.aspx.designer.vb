Option Strict On
Option Explicit On


Partial Public Class Paymentgateway

    '''<summary>
    '''totalbox control.
    '''</summary>
    Protected WithEvents totalbox As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''paypal control.
    '''</summary>
    Protected WithEvents paypal As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''electroneum control.
    '''</summary>
    Protected WithEvents electroneum As Global.System.Web.UI.WebControls.Button
End Class
