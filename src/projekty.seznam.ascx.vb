Imports System.Data

Partial Public Class Projekty_seznam
    Inherits System.Web.UI.UserControl

    Public sAdresaUpravit As String = "/Reference-upravit.html"
    Public sAdresaOdstranit As String = "/Reference-odstranit.html"
    Public sAdresaSave As String = "/Reference-seznam.html"
    Private sStrankaID As String = "200"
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

        NacistData()

        NacistKategorie()

        'TAB seo
        Links.LoadLink(sStrankaID, 0, txtTitle.Text, txtLink.Text, txtHorniMenuText.Text, txtDescription.Text, "")
    End Sub

    ''' <summary>
    ''' Načtení Titulku, Textu, Perex
    ''' </summary>
    Public Sub NacistData()
        Dim t As DataTable = DB.ExecuteSelectCommand("SELECT * FROM [projekty].[zaznam] WHERE id = " & sStrankaID, "")

        Dim r As DataRow = t.Rows(0)

        txtNadpis.Text = CStr(r("nadpis" & _Language))
        txtText.Text = CStr(r("text" & _Language))

        If _Language <> "cz" Then
            lblNadpis.Text = CStr(r("nadpiscz"))
            lblText.Text = CStr(r("textcz"))
        Else : ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
        End If
    End Sub

    Public Sub NacistKategorie()
        If Request.QueryString("id") <> "" And Request.QueryString("id") <> "0" And Integer.TryParse(Request.QueryString("id"), Nothing) Then
            Me.sKategorieID = Request.QueryString("id")
        End If

        Dim t As DataTable = DB.ExecuteSelectCommand("SELECT * FROM [projekty].[kategorie] ORDER BY rok DESC", "")

        For Each r As DataRow In t.Rows
            ddKategorie.Items.Add(New Telerik.Web.UI.RadComboBoxItem(CStr(r("nadpis" & _Language)), CStr(r("id"))))

            If sKategorieID = "" Then
                sKategorieID = CStr(r("id"))
            End If
        Next

        If sKategorieID <> "" Then
            ddKategorie.SelectedValue = sKategorieID
        End If

        If t.Rows.Count = 0 Then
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
        Response.Redirect("/" & "id-" & e.Value & "/Reference-seznam.html")
    End Sub

    Public Sub NacistProjekty()
        Dim sTable As String = ""

        Dim t As DataTable = DB.ExecuteSelectCommand("SELECT * FROM " & Me.sTable & " WHERE rokid = " & sKategorieID & " ORDER BY sort", "")

        For Each r As DataRow In t.Rows

            sTable = sTable & "<tr id=""sort" & r("id") & """>"

            'EDIT
            sTable = sTable & "<td class=""item-edit first""><a href=""/" & "zaznamid-" & sKategorieID & "-" & r("id") & sAdresaUpravit & """>Upravit</a></td>"

            'REMOVE
            sTable = sTable & "<td class=""item-edit""><a href=""#"" onclick=""ConfirmDelete('Odstranit referenci', 'Opravdu chcete odstranit referenci?','/" & "zaznamid-" & sKategorieID & "-" & r("id") & sAdresaOdstranit & "','','');return false;"">Odstranit</a></td>"

            'PUBLIC            
            sTable = sTable & "<td class=""pointer"">"

            If r("zobrazit" & _Language) = "False" Then
                sTable = sTable & "<span class=""label label-red""> </span>" & "&nbsp;"
            End If

            'Lokalizace nadpisu
            If r("nadpis" & _Language) = "" Then
                r("nadpis" & _Language) = "<span class=""lokalizace-empty"">" & r("nadpiscz") & "</span>"
            End If

            'Lokalizace textu
            If r("kratkytext" & _Language) = "" Then
                r("kratkytext" & _Language) = "<span class=""lokalizace-empty"">" & r("kratkytextcz") & "</span>"
            End If

            sTable = sTable & r("nadpis" & _Language) & "</td>"
            sTable = sTable & "<td class=""pointer"">" & r("kratkytext" & _Language) & "</td>"

            sTable = sTable & "</tr>"
        Next

        ph.Controls.Add(New LiteralControl(sTable))

        sTable = ""

        'Pokud neexistuje zadný záznam
        If t.Rows.Count = 0 Then
            phTable.Visible = False
            phNoItem.Controls.Add(New LiteralControl("<div class=""noitem"">" & "Není nalezená žádná reference." & "</div>"))
        End If

    End Sub

    Private Sub cmdSave_Click(sender As Object, e As System.EventArgs) Handles cmdSave.Click
        DB.ExecuteCommand("UPDATE [projekty].[zaznam] SET nadpis" & _Language & " = '" & Docs._PrevestTextNaBezpecny(txtNadpis.Text) & "', text" & _Language & " = '" & Docs._PrevestTextNaBezpecny(txtText.Text) & "' WHERE id = " & sStrankaID, "")

        'TAB seo
        Links.SaveLink(sStrankaID, 0, txtTitle.Text, txtLink.Text, txtHorniMenuText.Text, txtDescription.Text, "")

        _NotifyText = "Stránka je uložená."

        Response.Redirect(sAdresaSave)
    End Sub

    Private Sub cmdNovy_Click(sender As Object, e As System.EventArgs) Handles cmdNovy.Click
        Response.Redirect("/zaznamid-" & sKategorieID & "-0" & sAdresaUpravit)
    End Sub
End Class
