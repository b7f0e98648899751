Imports System.Data

Partial Public Class Projekty_seznam
    Inherits System.Web.UI.UserControl

    Public sAdresaUpravit As String = "/Reference-upravit.html"
    Public sAdresaOdstranit As String = "/Reference-odstranit.html"
    Public sAdresaSave As String = "/Reference-seznam.html"
    ''' <summary>
    ''' Fixed id of the single [projekty].[zaznam] row that the heading and text boxes edit. The SEO
    ''' link data is loaded and saved under the same id.
    ''' </summary>
    Private sStrankaID As String = "200"
    ''' <summary>
    ''' Stays empty until NacistKategorie sets it, either from the query string or from the first
    ''' category row. NacistProjekty and cmdNovy_Click then build their SQL and URLs from it.
    ''' </summary>
    Private sKategorieID As String
    Public sTable As String = "[projekty].[list]"
    Public bShowLocalization As Boolean = False
    Private sFotoCestaRelativni As String
    Private sFotoCestaAbsolutni As String

    ''' <summary>
    ''' Nastavení objektů na stránce 
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        cmdNovy.Attributes.Add("onclick", "ShowPopInfo('Probíhá načítání stránky...');")
        cmdSave.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání stránky...');")

        ' Order matters: NacistKategorie must run here because the click handlers, which run after
        ' Load, read sKategorieID.
        NacistData()

        NacistKategorie()

        'TAB seo
        Links.LoadLink(sStrankaID, 0, txtTitle.Text, txtLink.Text, txtHorniMenuText.Text, txtDescription.Text, "")
    End Sub

    ''' <summary>
    ''' Načtení Titulku, Textu, Perex
    ''' </summary>
    Public Sub NacistData()
        ' The record with this id must exist, because Rows(0) on an empty result raises an
        ' exception.
        Dim dt As DataTable = DB.ExecuteSelectCommand("SELECT * FROM [projekty].[zaznam] WHERE id = " & sStrankaID, "")

        Dim dr As DataRow = dt.Rows(0)

        ' Column names get the _Language suffix appended; for example, with "en" this reads
        ' nadpisen and texten.
        txtNadpis.Text = CStr(dr("nadpis" & _Language))
        txtText.Text = CStr(dr("text" & _Language))

        ' For any language other than cz, the cz heading and text appear in labels as a reference.
        ' For cz, a script sent through the ajax manager hides the localization labels.
        If _Language <> "cz" Then
            lblNadpis.Text = CStr(dr("nadpiscz"))
            lblText.Text = CStr(dr("textcz"))
        Else : ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
        End If
    End Sub

    Public Sub NacistKategorie()
        ' Only a non-empty, non-zero integer id is taken. For example, "?id=5" gives "5", while
        ' "?id=0" or "?id=abc" leaves sKategorieID empty.
        If Request.QueryString("id") <> "" And Request.QueryString("id") <> "0" And Integer.TryParse(Request.QueryString("id"), Nothing) Then
            Me.sKategorieID = Request.QueryString("id")
        End If

        Dim dt As DataTable = DB.ExecuteSelectCommand("SELECT * FROM [projekty].[kategorie] ORDER BY rok DESC", "")

        ' Rows come newest rok first, so when no valid id was given, the first category listed
        ' becomes the selected one.
        For Each dr As DataRow In dt.Rows
            ddKategorie.Items.Add(New Telerik.Web.UI.RadComboBoxItem(CStr(dr("nadpis" & _Language)), CStr(dr("id"))))

            If sKategorieID = "" Then
                sKategorieID = CStr(dr("id"))
            End If
        Next

        If sKategorieID <> "" Then
            ddKategorie.SelectedValue = sKategorieID
        End If

        ' With no categories, the combo, table and new button are hidden and a link to add a
        ' category is shown. Otherwise the item list is built.
        If dt.Rows.Count = 0 Then
            ddKategorie.Visible = False
            phTable.Visible = False
            cmdNovy.Visible = False
            phNoItem.Controls.Add(New LiteralControl("<div class=""noitem"">" & "Není nalezená žádná kategorie." & "<br/>" & "<a style=""font-size:14px;text-decoration:underline;"" href=""/Reference-kategorie-upravit.html"">Přidat kategorii</a></div>"))
        Else : NacistProjekty()

            ' nastavi poradi zoznamu podla PK
            Dim sort As New ZenvoTix.SortItems

            sort.InsertSorting(sTable, ZenvoTix.SortItems.eRazeni.Tabulka)
        End If
    End Sub

    Private Sub ddKategorie_SelectedIndexChanged(sender As Object, e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs) Handles ddKategorie.SelectedIndexChanged
        ' Choosing category 7 reloads "/id-7/Reference-seznam.html", which NacistKategorie then
        ' reads back as the id.
        Response.Redirect("/" & "id-" & e.Value & "/Reference-seznam.html")
    End Sub

    Public Sub NacistProjekty()
        Dim sHTML As String = ""

        ' Only items whose rokid equals the current category are listed, in the order of their
        ' sort column.
        Dim dt As DataTable = DB.ExecuteSelectCommand("SELECT * FROM " & Me.sTable & " WHERE rokid = " & sKategorieID & " ORDER BY sort", "")

        For Each dr As DataRow In dt.Rows

            ' Each row gets the id "sort" plus the record id, for example "sort12".
            sHTML = sHTML & "<tr id=""sort" & dr("id") & """>"

            'EDIT
            sHTML = sHTML & "<td class=""item-edit first""><a href=""/" & "zaznamid-" & sKategorieID & "-" & dr("id") & sAdresaUpravit & """>Upravit</a></td>"

            'REMOVE
            sHTML = sHTML & "<td class=""item-edit""><a href=""#"" onclick=""ConfirmDelete('Odstranit referenci', 'Opravdu chcete odstranit referenci?','/" & "zaznamid-" & sKategorieID & "-" & dr("id") & sAdresaOdstranit & "','','');return false;"">Odstranit</a></td>"

            'PUBLIC            
            sHTML = sHTML & "<td class=""pointer"">"

            ' A red label marks records whose visibility column for the current language holds
            ' "False".
            If dr("zobrazit" & _Language) = "False" Then
                sHTML = sHTML & "<span class=""label label-red""> </span>" & "&nbsp;"
            End If

            'Lokalizace nadpisu
            If dr("nadpis" & _Language) = "" Then
                ' An empty localized value falls back to the cz value wrapped in a
                ' lokalizace-empty span. Only the in-memory row changes.
                dr("nadpis" & _Language) = "<span class=""lokalizace-empty"">" & dr("nadpiscz") & "</span>"
            End If

            'Lokalizace textu
            If dr("kratkytext" & _Language) = "" Then
                dr("kratkytext" & _Language) = "<span class=""lokalizace-empty"">" & dr("kratkytextcz") & "</span>"
            End If

            sHTML = sHTML & dr("nadpis" & _Language) & "</td>"
            sHTML = sHTML & "<td class=""pointer"">" & dr("kratkytext" & _Language) & "</td>"

            sHTML = sHTML & "</tr>"
        Next

        ' All rows are added as one literal into ph.
        ph.Controls.Add(New LiteralControl(sHTML))

        sHTML = ""

        'Pokud neexistuje zadný záznam
        If dt.Rows.Count = 0 Then
            phTable.Visible = False
            phNoItem.Controls.Add(New LiteralControl("<div class=""noitem"">" & "Není nalezená žádná reference." & "</div>"))
        End If

    End Sub

    Private Sub cmdSave_Click(sender As Object, e As System.EventArgs) Handles cmdSave.Click
        ' Heading and text are written into the current language's columns after passing through
        ' Docs._PrevestTextNaBezpecny.
        DB.ExecuteCommand("UPDATE [projekty].[zaznam] SET nadpis" & _Language & " = '" & Docs._PrevestTextNaBezpecny(txtNadpis.Text) & "', text" & _Language & " = '" & Docs._PrevestTextNaBezpecny(txtText.Text) & "' WHERE id = " & sStrankaID, "")

        'TAB seo
        Links.SaveLink(sStrankaID, 0, txtTitle.Text, txtLink.Text, txtHorniMenuText.Text, txtDescription.Text, "")

        _NotifyText = "Stránka je uložená."

        Response.Redirect(sAdresaSave)
    End Sub

    Private Sub cmdNovy_Click(sender As Object, e As System.EventArgs) Handles cmdNovy.Click
        ' Record id 0 in the URL opens the edit page for a new item; for category 3 it gives
        ' "/zaznamid-3-0/Reference-upravit.html".
        Response.Redirect("/zaznamid-" & sKategorieID & "-0" & sAdresaUpravit)
    End Sub
End Class
