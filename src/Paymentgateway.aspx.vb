Imports System.Web

''' <summary>
''' Keeps the checkout posted from Checkout.aspx in the session, sends a visitor who is not signed
''' in to Account.aspx first, and lets the buyer pick how to pay.
''' </summary>
Public Class Paymentgateway
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Request.Form("price") IsNot Nothing Then
            For Each key In {"itemsincart", "costs", "price", "shippinginfo"}
                HttpContext.Current.Session(key) = Request.Form(key)
            Next
        End If
        If HttpContext.Current.Session("price") Is Nothing Then
            Response.Redirect("Default.aspx")
        End If
        If HttpContext.Current.Session("user") Is Nothing Then
            HttpContext.Current.Session("payment") = True
            Response.Redirect("Account.aspx")
        End If
        totalbox.Text = "Total = $" & HttpContext.Current.Session("price")
    End Sub

    Protected Sub Paypal_Click(sender As Object, e As EventArgs) Handles paypal.Click
        HttpContext.Current.Session("paymenttype") = "PayPal"
        Response.Redirect("Paymentgateway-proto.aspx")
    End Sub

    Protected Sub Electroneum_Click(sender As Object, e As EventArgs) Handles electroneum.Click
        HttpContext.Current.Session("paymenttype") = "Crypto: Electroneum"
        Response.Redirect("Paymentelectroneum.aspx")
    End Sub
End Class
