Imports Telerik.Web.UI

Public Class UvodniStrana_Slider_Seznam
    Inherits UserControl

    ''' <summary>
    ''' The fields are public, so a hosting page can point the control at another table and other
    ''' addresses. sTable is placed as written into the query text, so it must be a valid table
    ''' name.
    ''' </summary>
    Public sAdresaUpravit As String = "/Uvodni-strana-slider-upravit.html"
    Public sAdresaOdstranit As String = "/Uvodni-strana-slider-odstranit.html"
    Public sAdresaSave As String = "/Uvodni-strana-slider.html"
    Public sTable As String = "[uvodni-strana].[slider]"
    Public bShowLocalization As Boolean = True

    ''' <summary>
    ''' Builds the rows on every load. It then passes sTable to the sorting helper in table mode and
    ''' makes the new-record button show a loading message when clicked.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        NacistZaznamy()

        Dim sort = New ZenvoTix.SortItems
        sort.InsertSorting(sTable, ZenvoTix.SortItems.eRazeni.Tabulka)

        cmdNovy.Attributes.Add("onclick", "ShowPopInfo('Probíhá načítání stránky...');")
    End Sub

    ''' <summary>
    ''' Renders one row per record in sort order. For id 7 the row id is "sort7" and the edit link
    ''' is "/id-7/Uvodni-strana-slider-upravit.html".
    ''' </summary>
    Sub NacistZaznamy()
        Dim sHTML As String = ""
        Dim dt As DataTable = DB.ExecuteSelectCommand("SELECT * FROM " & sTable & " ORDER BY sort", "")
        ' The sorting tip is hidden when there are fewer than two records, since there is nothing
        ' to reorder.
        If dt.Rows.Count < 2 Then phTip.Visible = False
        For Each dr As DataRow In dt.Rows
            sHTML &= "<tr id=""sort" & dr("id") & """>"
            sHTML &= "<td class=""item-edit first""><a href=""/id-" & dr("id") & sAdresaUpravit & """>Upravit</a></td>"
            sHTML &= "<td class=""item-edit""><a href=""#"" onclick=""ConfirmDelete('Odstranit snímek', 'Opravdu chcete odstranit snímek?','/id-" & dr("id") & sAdresaOdstranit & "','','');return false;"">Odstranit</a></td>"
            ' The thumbnail path joins id, photo version, name and extension, for example
            ' ".../Slider/7/v3/Nahled2/foto.jpg".
            sHTML &= "<td class=""width-120 pointer""><img src=""" & Properties._PathFotoRelative & "/Uvodni-strana/Slider/" & dr("id") & "/v" & dr("fotoverze") & "/Nahled2/" & dr("fotonazev") & dr("fotopripona") & """ /></td>"
            ' The title column is picked by appending the current language suffix to "nadpis".
            sHTML &= "<td class=""pointer"">" & dr("nadpis" & Properties._Language) & "</td>"
            sHTML &= "</tr>"
        Next
        ph.Controls.Add(New LiteralControl(sHTML))

        sHTML = ""

        'Pokud není nalezený žádný záznam, skryje se tabulka a zobrazí se hláška
        If dt.Rows.Count = 0 Then
            phTable.Visible = False
            phNoItem.Controls.Add(New LiteralControl("<div class=""noitem"">Není nalezený žádný snímek.</div>"))
        End If
    End Sub


    ''' <summary>
    ''' A new record opens the edit address without an "/id-" prefix.
    ''' </summary>
    Private Sub cmdNovy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNovy.Click
        Response.Redirect(sAdresaUpravit)
    End Sub
End Class
