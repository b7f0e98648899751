' Stand-in for a behaviour of Microsoft's ASP.NET that Mono's lacks: there, a cookie added to
' Response.Cookies is at once also in Request.Cookies, so code that adds a cookie only when the
' request has none adds it once. Under Mono such code adds it on every call, and the later, empty
' copies overwrite the first in the browser. This module sends only the first cookie of each name,
' the one that Response.Cookies(name) returns and the code sets.
Imports System.Web

Namespace UrlRewrite
    Public Class ResponseCookiesModule
        Implements IHttpModule

        Public Sub Init(app As HttpApplication) Implements IHttpModule.Init
            AddHandler app.EndRequest, AddressOf EndRequest
        End Sub

        Public Sub Dispose() Implements IHttpModule.Dispose
        End Sub

        Private Sub EndRequest(sender As Object, e As EventArgs)
            Dim cookies As HttpCookieCollection = CType(sender, HttpApplication).Context.Response.Cookies
            Dim first As New List(Of HttpCookie)
            For i As Integer = 0 To cookies.Count - 1
                If Not first.Exists(Function(c) c.Name = cookies(i).Name) Then first.Add(cookies(i))
            Next
            If first.Count = cookies.Count Then Return
            cookies.Clear()
            For Each c As HttpCookie In first
                cookies.Add(c)
            Next
        End Sub

    End Class
End Namespace
