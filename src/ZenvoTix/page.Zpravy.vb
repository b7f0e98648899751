Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ZenvoTix
Public Class PageZpravy

    ''' <summary>
    ''' Lists messages newest first. A type 2 row is treated as a new-order counter, with stav as
    ''' the count and odkaz as the link.
    ''' </summary>
    Public Sub Zobrazit(ph As PlaceHolder)
        Dim str As String = ""

        str &= "<div class=""container form"">"
        str &= "<div class=""row"">"
        str &= "<div class=""col-xs-12 form-title"">"
        str &= "Zprávy"
        str &= "</div>"
        str &= "</div>"
        ph.Controls.Add(New LiteralControl(str))

        str = ""

        Dim dt As DataTable = DB.ExecuteSelectCommand("SELECT * FROM [nastaveni].[zpravy] WHERE typ <> 2 ORDER BY datum DESC")
        Dim dtObjednavky As DataTable = DB.ExecuteSelectCommand("SELECT stav, odkaz FROM [nastaveni].[zpravy] WHERE typ = 2")
        ' pocet counts ordinary messages plus one when the counter is positive, and only the first
        ' type 2 row is read. With no messages and stav 4, pocet is 1 and the table holds just the
        ' order line. A pocet of 0 shows the empty notice instead of a table.
        Dim pocet As Int16 = 0
        pocet = dt.Rows.Count
        If dtObjednavky.Rows.Count > 0 Then
            If dtObjednavky.Rows(0)("stav") > 0 Then pocet += 1
        End If
        If pocet > 0 Then
            str &= "<div class=""row"">"
            str &= "<div class=""col-xs-12"">"
            str &= "<table class=""table table-striped"">"
        End If

        If dtObjednavky.Rows.Count > 0 Then
            If dtObjednavky.Rows(0)("stav") > 0 Then
                str &= "<tr>"
                str &= "<td class=""text-center""><a href=""/" & dtObjednavky.Rows(0)("odkaz") & """>Počet nových objednávek: " & dtObjednavky.Rows(0)("stav") & "</a></td></tr>"
            End If
        End If

        For Each dr As DataRow In dt.Rows
            str &= "<tr><td>"
            If dr("popis") <> "" Then
                str &= "<strong>" & dr("nadpis") & "</strong><br/>" & dr("popis")
            Else
                str &= dr("nadpis")
            End If
            If dr("odkaz") <> "" Then str &= "<br/><a href=""" & dr("odkaz") & """>Zobrazit více informací</a>"
            str &= "</td></tr>"
        Next
        If pocet > 0 Then
            str &= "</table>"
            str &= "</div></div>"
        End If

        If pocet = 0 Then
            ph.Controls.Add(New LiteralControl("<div class=""noitem"">Není nalezena žádná zpráva.</div>"))
        End If

        str &= "<div class=""row"">"
        str &= "<div class=""col-xs-12 form-footer"">"
        str &= "</div>"
        str &= "</div>"

        str &= "</div>"
        ph.Controls.Add(New LiteralControl(str))
        str = ""

        ' Viewing marks every message with stav 1. The order matters because this update also hits
        ' the type 2 row, which the second statement then resets to a count of 0.
        DB.ExecuteCommand("UPDATE [nastaveni].[zpravy] SET stav = 1")
        DB.ExecuteCommand("UPDATE [nastaveni].[zpravy] SET stav = 0 WHERE typ = 2")

    End Sub
End Class
End Namespace
