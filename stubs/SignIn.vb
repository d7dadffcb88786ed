' Stand-in for the product's directory sign-in page, which is not part of this project. Forms authentication sends
' visitors here; it takes a UserID, sets the Forms authentication cookie and returns to ReturnUrl. It checks no
' password: the page's own session and security-administrator checks stay in force.
Imports System.Web
Imports System.Web.Security

Public Class SignInStandIn
    Implements IHttpHandler

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        If context.Request.HttpMethod = "POST" AndAlso context.Request.Form("UserID") <> "" Then
            FormsAuthentication.RedirectFromLoginPage(context.Request.Form("UserID"), False)
            Exit Sub
        End If
        context.Response.ContentType = "text/html"
        context.Response.Write("<!DOCTYPE html><html><head><title>Sign in</title></head><body><form method=""post"">" &
            "<label>UserID <input name=""UserID"" autofocus /></label> <input type=""submit"" value=""Sign in"" /></form></body></html>")
    End Sub

End Class
