''' <summary>
''' Renders the rows of the table named in sTable, ordered by its sort column, as HTML table rows
''' with edit and delete links, then registers that table with ZenvoTix.SortItems on every load.
''' Which title and visibility columns are read depends on the current admin language suffix. With
''' no rows, the table is hidden and a notice is shown instead. The new button opens the edit
''' address with no id.
''' </summary>
Public Class Projekty_kategorie_seznam
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' Row links prefix these with "/id-" and the row id, e.g. id 7 gives
    ''' "/id-7/Reference-kategorie-upravit.html".
    ''' </summary>
    Public sAdresaUpravit As String = "/Reference-kategorie-upravit.html"
    Public sAdresaOdstranit As String = "/Reference-kategorie-odstranit.html"
    Public sAdresaSave As String = "/Reference-kategorie-seznam.html"
    Public sTable As String = "[projekty].[kategorie]"
    Public bShowLocalization As Boolean = True

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        NacistZaznamy()

        cmdNovy.Attributes.Add("onclick", "ShowPopInfo('Probíhá načítání stránky...');")
        Dim cls As New ZenvoTix.SortItems
        cls.InsertSorting(sTable, ZenvoTix.SortItems.eRazeni.Tabulka) 'NÁZEV TABULKY
    End Sub

    Public Sub NacistZaznamy()
        Dim sHTML As String = ""
        Dim dt As DataTable = DB.ExecuteSelectCommand("SELECT * FROM " + sTable + " ORDER BY sort", "")
        For Each r As DataRow In dt.Rows
            ' Each row's element id is "sort" plus its record id, e.g. "sort7".
            sHTML &= "<tr id=""sort" & r("id") & """>"
            sHTML &= "<td class=""item-edit first""><a href=""/id-" & r("id") & sAdresaUpravit & """>Upravit</a></td>"
            sHTML &= "<td class=""item-edit""><a href=""#"" onclick=""ConfirmDelete('Odstranit kategorii', 'Opravdu chcete odstranit kategorii? Budou odstraněné všechny reference v této kategorii.','/id-" & r("id") & sAdresaOdstranit & "','','');return false;"">Odstranit</a></td>"
            sHTML &= "<td class=""pointer"">"
            ' Columns are chosen by appending the language suffix, e.g. "zobrazit" plus the
            ' suffix; a value of "False" adds a red label before the title.
            If r("zobrazit" + Admin.Properties._Language) = "False" Then sHTML &= "<span class=""label label-red""> </span>&nbsp;"
            sHTML &= r("nadpis" + Admin.Properties._Language) & "</td>"
            sHTML &= "</tr>"
        Next
        ph.Controls.Add(New LiteralControl(sHTML))

        sHTML = ""

        ' The empty literal is still added to ph before this check hides phTable.
        If dt.Rows.Count = 0 Then
            phTable.Visible = False
            phNoItem.Controls.Add(New LiteralControl("<div class=""noitem"">Není nalezená žádná kategorie.</div>"))
        End If
    End Sub

    Private Sub cmdNovy_Click(sender As Object, e As EventArgs) Handles cmdNovy.Click
        Response.Redirect(sAdresaUpravit)
    End Sub

End Class
