Namespace Cylaza.Sysatro.CAS
    Public Class GenFunction
        ' Sends a request whose session holds no hospital to the sign-in page, which returns to
        ' the requested URL; Redirect ends the request.
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            If context.Session("HoCode") Is Nothing Then
                context.Response.Redirect("~/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl))
            End If
        End Sub
    End Class
End Namespace
