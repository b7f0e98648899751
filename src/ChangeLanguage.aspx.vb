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

        ' Throws without a Referer header, since UrlReferrer is then Nothing.
        Response.Redirect(Request.UrlReferrer.ToString)

    End Sub

End Class
