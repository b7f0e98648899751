Public Class ChangeLanguage
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Select Case True
            ' A missing lang also selects "cz". Unknown values keep the current language.
            Case Request.QueryString("lang") = "" Or Request.QueryString("lang") = "cz"

                Properties._Language = "cz"

            Case Request.QueryString("lang") = "en"

                Properties._Language = "en"

        End Select

        ' Without a Referer header (UrlReferrer is Nothing) it goes to the home page editor.
        Response.Redirect(If(Request.UrlReferrer Is Nothing, "/Default.aspx", Request.UrlReferrer.ToString))

    End Sub

End Class
