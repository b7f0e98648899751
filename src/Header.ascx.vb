Imports Admin.ZenvoTix
Imports System.Web
Imports System.Web.UI
Imports System.Web.Optimization

Public Class Header
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Picks stylesheets by environment. When _PathAdminRelative contains "localhost", four
    ''' separate compiled sheets are linked; otherwise only Style.min.css is linked. Init.Initialize
    ''' sets that value to a localhost address in its development branch. It must have run first,
    ''' since the value is read from application state.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If _PathAdminRelative.Contains("localhost") Then
            Me.phMeta.Controls.Add(New LiteralControl("<link href=""/Styles/Compiled/bootstrap.css"" type=""text/css"" rel=""stylesheet"" />"))
            Me.phMeta.Controls.Add(New LiteralControl("<link href=""/Styles/Compiled/sweetalert.css"" type=""text/css"" rel=""stylesheet"" />"))
            Me.phMeta.Controls.Add(New LiteralControl("<link href=""/Styles/Compiled/slicknav.css"" type=""text/css"" rel=""stylesheet"" />"))
            Me.phMeta.Controls.Add(New LiteralControl("<link href=""/Styles/Compiled/Document.css"" type=""text/css"" rel=""stylesheet"" />"))
        Else
            Me.phMeta.Controls.Add(New LiteralControl("<link href=""/Styles/Style.min.css"" type=""text/css"" rel=""stylesheet"" />"))
        End If

        ' Scripts.Render emits the script tags for the "~/Scripts/js" bundle, bundled or
        ' individual according to the optimization settings. The markup is injected into phSkripty
        ' as a literal.
        Dim pluginsScripts As HtmlString = Scripts.Render("~/Scripts/js")
        Me.phSkripty.Controls.Add(New LiteralControl(pluginsScripts.ToHtmlString()))
    End Sub

    ''' <summary>
    ''' Clears the title placeholder first, so repeated calls replace the title rather than append
    ''' to it. In VB a Nothing argument also compares equal to "", so it gets the default text too.
    ''' </summary>
    Public Sub _Titulek(ByVal text As String)
        Me.phTitle.Controls.Clear()
        If text = "" Then text = "Administrace Demo"
        Me.phTitle.Controls.Add(New LiteralControl(Docs._PrevestTextZBezpecneho(text)))
    End Sub

End Class
