Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Admin.ZenvoTix

Namespace ZenvoTix
Public Class PageUzivatel

    Public sUzivatelID As String

    ''' <summary>
    ''' Renders all users in username order. The title block and each row are added as separate
    ''' LiteralControls.
    ''' </summary>
    Public Sub SeznamUzivatelu(ph As PlaceHolder)
        Dim str As String = ""

        str &= "<div class=""container form"">"
        str &= "<div class=""row"">"
        str &= "<div class=""col-xs-12 form-title"">"
        str &= "Uživatelé"
        str &= "</div>"
        str &= "</div>"
        ph.Controls.Add(New LiteralControl(str))

        str = ""
        str &= "<div class=""row"">"
        str &= "<div class=""col-xs-12"">"
        str &= "<table class=""table"">"
        For Each drData As DataRow In DB.ExecuteSelectCommand("SELECT * FROM [users].[list] ORDER BY username").Rows
            str &= "<tr>"
            ' Only the user named admin gets separate edit and delete cells. Other users get one
            ' edit cell spanning both columns, and the admin account's own row has no delete link.
            If Properties._UserName = "admin" Then
                str &= "<td class=""item-edit first""><a href=""/id-" & drData("id") & "/Nastaveni-Uzivatele.html"">Editovat</a></td>"
                If drData("username") <> "admin" Then
                    ' The username is JavaScript-encoded for the ConfirmDelete string argument,
                    ' then attribute-encoded because it sits inside the onclick attribute.
                    str &= "<td class=""item-edit""><a href=""#"" onclick=""ConfirmDelete('Odstranit uživatele', 'Opravdu chcete odstranit uživatele " & HttpUtility.HtmlAttributeEncode(HttpUtility.JavaScriptStringEncode(Convert.ToString(drData("username")))) & "?','/id-" & drData("id") & "/Odstranit-Uzivatele.html','','');return false;"">Odstranit</a></td>"
                Else
                    str &= "<td class=""item-edit first""></td>"
                End If
            Else
                str &= "<td class=""item-edit first"" colspan=""2""><a href=""/id-" & drData("id") & "/Nastaveni-Uzivatele.html"">Editovat</a></td>"
            End If
            str &= "<td>" & HttpUtility.HtmlEncode(Convert.ToString(drData("username"))) & "</td>"
            str &= "<td>" & HttpUtility.HtmlEncode(Convert.ToString(drData("name"))) & "</td>"
            ph.Controls.Add(New LiteralControl(str))
            str = ""
            ph.Controls.Add(New LiteralControl("</td></tr>"))
        Next
        str &= "</table>"
        str &= "</div></div>"

        str &= "<div class=""row"">"
        str &= "<div class=""col-xs-12 form-footer"">"
        str &= "</div>"
        str &= "</div>"

        str &= "</div>"
        ph.Controls.Add(New LiteralControl(str))
        str = ""
    End Sub

    ''' <summary>
    ''' Response.Redirect with one argument ends the response, so an empty sID never reaches the
    ''' DELETE. After the delete, the notice is stored in Properties._NotifyText before redirecting
    ''' back to the list.
    ''' </summary>
    Public Sub OdstranitUzivatele(ByVal sID As String, ph As PlaceHolder)

        If sID = "" Then HttpContext.Current.Response.Redirect("/Seznam-Uzivatelu.html")

        DB.ExecuteCommand("DELETE FROM [users].[list] WHERE id = '" & Docs._PrevestTextNaBezpecny(sID) & "'")

        Properties._NotifyText = "Uživatel je odstraněn."
        HttpContext.Current.Response.Redirect("/Seznam-Uzivatelu.html")

    End Sub
End Class
End Namespace
