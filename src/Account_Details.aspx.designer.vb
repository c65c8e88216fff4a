Option Strict On
Option Explicit On


Partial Public Class Account_Details

    '''<summary>
    '''detailspanel control.
    '''</summary>
    Protected WithEvents detailspanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''details control.
    '''</summary>
    Protected WithEvents details As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''orders control.
    '''</summary>
    Protected WithEvents orders As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''createpanel control.
    '''</summary>
    Protected WithEvents createpanel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''newemail control.
    '''</summary>
    Protected WithEvents newemail As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''newpassword control.
    '''</summary>
    Protected WithEvents newpassword As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''newhint control.
    '''</summary>
    Protected WithEvents newhint As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''newfirstname control.
    '''</summary>
    Protected WithEvents newfirstname As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''newlastname control.
    '''</summary>
    Protected WithEvents newlastname As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''newaddress control.
    '''</summary>
    Protected WithEvents newaddress As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''newcity control.
    '''</summary>
    Protected WithEvents newcity As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''newstate control.
    '''</summary>
    Protected WithEvents newstate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''newcountry control.
    '''</summary>
    Protected WithEvents newcountry As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''newphone control.
    '''</summary>
    Protected WithEvents newphone As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''newover18 control.
    '''</summary>
    Protected WithEvents newover18 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''create control.
    '''</summary>
    Protected WithEvents create As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''statusbox control.
    '''</summary>
    Protected WithEvents statusbox As Global.System.Web.UI.WebControls.TextBox
End Class
