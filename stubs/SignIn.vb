Imports System.Web.SessionState

' Stand-in for the hospital system's sign-in, which sets Session("UserCode") and Session("HoCode").
' It checks nothing: the form takes a user code and a clinic code, stores both in the session and goes on to the page.
Public Class SignInHandler
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        If context.Request.HttpMethod = "POST" Then
            context.Session("UserCode") = context.Request.Form("UserCode")
            context.Session("HoCode") = context.Request.Form("HoCode")
            context.Response.Redirect("~/TV/TVDisplaySystems.aspx")
            Return
        End If
        context.Response.ContentType = "text/html"
        context.Response.Write("<!DOCTYPE html><html><head><title>Sign in (stand-in)</title></head><body><form method=""post"">" &
            "<p>User code <input name=""UserCode"" id=""UserCode"" /></p><p>Clinic code <input name=""HoCode"" id=""HoCode"" /></p>" &
            "<p><input type=""submit"" id=""SignIn"" value=""Sign in"" /></p></form></body></html>")
    End Sub
End Class
