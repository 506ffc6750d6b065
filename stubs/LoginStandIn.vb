' Stand-in for the hospital system's sign-in, which is not part of this project: it asks only
' for the hospital code, keeps it in Session("HoCode") and returns to ReturnUrl.
Public Class LoginStandIn
    Implements IHttpHandler, SessionState.IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim hoCode As String = context.Request.Form("HoCode")
        If Not String.IsNullOrEmpty(hoCode) Then
            context.Session("HoCode") = hoCode
            context.Response.Redirect(If(context.Request.QueryString("ReturnUrl"), "~/"))
        Else
            context.Response.ContentType = "text/html"
            context.Response.Write("<html><body><form method=""post"">Hospital code: <input name=""HoCode"" /> <input type=""submit"" value=""Sign in"" /></form></body></html>")
        End If
    End Sub
End Class
