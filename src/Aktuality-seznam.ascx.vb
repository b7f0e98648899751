Imports System.Data
Imports System.Globalization
Imports Telerik.Web.UI

Public Class Aktuality_Seznam
    Inherits System.Web.UI.UserControl

    Private sStrankaID As String = "600"
    Public sAdresaUpravit As String = "/Aktuality-upravit.html"
    Public sAdresaOdstranit As String = "/Aktuality-odstranit.html"
    Public sAdresaSave As String = "/Aktuality-seznam.html"
    Public sTable As String = "[aktuality].[list]"
    Public bShowLocalization As Boolean = True


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Call NacistData() 'Načtení dat
        Call NacistZaznamy()

        'Notifikace
        cmdNovy.Attributes.Add("onclick", "ShowPopInfo('Probíhá načítání stránky...');")
        cmdSave.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání záznamu...');")

        'Sort
        Dim Sort As New ZenvoTix.SortItems
        Call Sort.InsertSorting(sTable, ZenvoTix.SortItems.eRazeni.Tabulka)

    End Sub

    Sub NacistData()

        ' The settings live in the single row with id 1, and Rows(0) requires that row to exist.
        Dim dtRes As DataTable = DB.ExecuteSelectCommand("SELECT * FROM [aktuality].[zaznam] WHERE id = 1", "")
        Dim drRow As DataRow = dtRes.Rows(0)

        ' Column names are built by appending the _Language suffix to a base name, so with
        ' _Language "en" this reads column "nadpisen"; "cz" is the base language.
        txtNadpis.Text = CStr(drRow("nadpis" & _Language))
        txtText.Text = CStr(drRow("text" & _Language))
        txtPocet_hlavni_strana.Text = drRow("pocet_hlavni_strana")

        ' For any language other than cz, the cz title and text are shown in labels for reference;
        ' for cz, client script hides the localize labels instead.
        If _Language <> "cz" Then

            lblNadpis.Text = drRow("nadpiscz")
            lblText.Text = drRow("textcz")

        Else
            ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
        End If

        'Menu data
        Call Links.LoadLink(CInt(sStrankaID), 0, txtTitle.Text, txtLink.Text, txtHorniMenuText.Text, txtDescription.Text, "")

    End Sub

    Sub NacistZaznamy()

        Dim sZaznam As String = ""

        'Načtení kategorií
        Dim dt As DataTable
        ' Records are read in their stored "sort" order, and each record becomes one HTML table
        ' row.
        dt = DB.ExecuteSelectCommand("SELECT * FROM " & sTable & " ORDER BY sort", "")

        For Each dr As DataRow In dt.Rows

            ' The row id is "sort" plus the record id, so id 42 gives "sort42".
            sZaznam &= "<tr id=""sort" & dr("id") & """>"

            ' The edit URL puts the id before the page address, so id 42 gives
            ' "/id-42/Aktuality-upravit.html".
            sZaznam &= "<td class=""item-edit first""><a href=""/id-" & dr("id") & sAdresaUpravit & """>Upravit</a></td>"
            ' Deleting first goes through the client ConfirmDelete dialog, and "return false"
            ' keeps the browser from following "#".
            sZaznam &= "<td class=""item-edit""><a href=""#"" onclick=""ConfirmDelete('Odstranit aktualitu', 'Opravdu chcete odstranit aktualitu?','/id-" & dr("id") & sAdresaOdstranit & "','','');return false;"">Odstranit</a></td>"

            ' Zobrazení v menu / text na stránce
            sZaznam += "<td class=""pointer"">"
            ' A record hidden in the current language gets a red label before its title.
            If dr("zobrazit" & _Language) = "False" Then sZaznam += "<span class=""label label-red""> </span>&nbsp;"

            ' An empty localized title or short text is replaced, only in the in-memory DataRow,
            ' by the cz value wrapped in a lokalizace-empty span.
            If dr("nadpis" & _Language) = "" Then dr("nadpis" & _Language) = "<span class=""lokalizace-empty"">" & dr("nadpiscz") & "</span>"

            If dr("kratkytext" & _Language) = "" Then dr("kratkytext" & _Language) = "<span class=""lokalizace-empty"">" & dr("kratkytextcz") & "</span>"

            sZaznam &= dr("nadpis" & _Language) & "</td>"

            ' The datum value is taken as a tick count and formatted as a short date in the
            ' current culture.
            sZaznam += "<td class=""right"">" & New DateTime(dr("datum")).ToShortDateString & "</td>"


            sZaznam += "</tr>"

        Next

        ph.Controls.Add(New LiteralControl(sZaznam))
        sZaznam = ""

        'PopUlate without items
        If dt.Rows.Count = 0 Then
            ' With no records, the table placeholder is hidden and a message is shown instead.
            phTable.Visible = False
            phNoItem.Controls.Add(New LiteralControl("<div class=""noitem"">Není nalezená žádná aktualita.</div>"))
        End If

    End Sub


    Private Sub cmdNovy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNovy.Click
        ' This URL has no "/id-" prefix, unlike the edit links in the rows.
        Response.Redirect(sAdresaUpravit)
    End Sub

    Sub UlozitZaznam()

        Dim sSQL As String
        ' A comma or a dot is accepted as the decimal separator, so "3,5" becomes 3.5; text that
        ' isn't a number throws a FormatException.
        Dim nPocet As Decimal = Decimal.Parse(txtPocet_hlavni_strana.Text.Replace(",", "."), NumberStyles.Number, CultureInfo.InvariantCulture)

        ' Apostrophes are doubled so the text stays inside its SQL quotes; only the current
        ' language's title and text columns are changed.
        sSQL = "UPDATE [aktuality].[zaznam] SET " &
               "nadpis" & _Language & " = '" & txtNadpis.Text.Replace("'", "''") & "', " &
               "text" & _Language & " = '" & txtText.Text.Replace("'", "''") & "', " &
               "pocet_hlavni_strana = " & nPocet.ToString(CultureInfo.InvariantCulture) &
               "WHERE id = 1"
        Call DB.ExecuteCommand(sSQL, "")

        'Menu data
        Call Links.SaveLink(CInt(sStrankaID), 0, txtTitle.Text, txtLink.Text, txtHorniMenuText.Text, txtDescription.Text, "")

    End Sub


    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSave.Click
        Call UlozitZaznam()
        ' The notification is set before the redirect because the redirect ends the request.
        _NotifyText = "Nastavení stránky je uložené."
        Response.Redirect(sAdresaSave)
    End Sub


End Class
