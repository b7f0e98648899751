''' <summary>
''' User control that edits the texts of one fixed record in [o-nas].[zaznam] for the current
''' language and lists the rows of sTable as an HTML table. On every load it fills the text boxes
''' and link fields from the record, builds the list rows, and registers sTable for table sorting.
''' Saving writes the heading and text columns for the current language back to the record, saves
''' the link settings, then redirects to sAdresaSave.
''' </summary>
Public Class Onas_Seznam
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Id of the only record this control edits; it is also passed to Links as an integer.
    ''' </summary>
    Private sStrankaID As String = "400"
    Public sAdresaUpravit As String = "/Onas-upravit.html"
    Public sAdresaOdstranit As String = "/Onas-odstranit.html"
    Public sAdresaSave As String = "/Onas-seznam.html"
    Public sTable As String = "[o-nas].[list]"
    Public bShowLocalization As Boolean = True

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.NacistData()
        Me.NacistZaznamy()
        cmdNovy.Attributes.Add("onclick", "ShowPopInfo('Probíhá načítání stránky...');")
        cmdSave.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání záznamu...');")
        Dim SortItems As New ZenvoTix.SortItems
        SortItems.InsertSorting(sTable, ZenvoTix.SortItems.eRazeni.Tabulka)
    End Sub

    Sub NacistData()
        ' Reads Rows(0) directly, so a missing record with this id throws.
        Dim dt As DataTable = DB.ExecuteSelectCommand("SELECT * FROM [o-nas].[zaznam] WHERE id = " & Me.sStrankaID, "")
        Dim dr As DataRow = dt.Rows(0)
        txtNadpis.Text = dr("nadpis" & _Language)
        txtText.Text = dr("text" & _Language)
        ' In other languages, the Czech heading and text are shown in labels for reference; in
        ' Czech, those labels are hidden by a client script.
        If _Language <> "cz" Then
            lblNadpis.Text = Server.HtmlEncode(Convert.ToString(dr("nadpiscz")))
            lblText.Text = dr("textcz")
        Else
            ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
        End If
        Links.LoadLink(CInt(Me.sStrankaID), 0, txtTitle.Text, txtLink.Text, txtHorniMenuText.Text, txtDescription.Text, "")

    End Sub

    Public Sub NacistZaznamy()
        Dim sHtml As String = ""
        Dim dt As DataTable = DB.ExecuteSelectCommand("SELECT * FROM " & Me.sTable & " ORDER BY sort", "")
        For Each dr As DataRow In dt.Rows
            sHtml &= "<tr id=""sort" & dr("id") & """>"
            ' The id is put in front of the page address, so id 5 gives "/id-5/Onas-upravit.html".
            sHtml &= "<td class=""item-edit first""><a href=""/id-" & dr("id") & Me.sAdresaUpravit & """>Upravit</a></td>"
            sHtml &= "<td class=""item-edit""><a href=""#"" onclick=""ConfirmDelete('Odstranit článek', 'Opravdu chcete odstranit článek?','/id-" & dr("id") & Me.sAdresaOdstranit & "','','');return false;"">Odstranit</a></td>"
            sHtml &= "<td class=""pointer"">"
            ' Rows hidden in the current language get a red label before the heading.
            If dr("zobrazit" & _Language) = "False" Then
                sHtml &= "<span class=""label label-red""> </span>&nbsp;"
            End If
            ' An empty heading in the current language falls back to the Czech heading, marked
            ' with the lokalizace-empty class.
            If dr("nadpis" & _Language) = "" Then
                sHtml &= "<span class=""lokalizace-empty"">" & Server.HtmlEncode(Convert.ToString(dr("nadpiscz"))) & "</span>"
            Else
                sHtml &= Server.HtmlEncode(Convert.ToString(dr("nadpis" & _Language)))
            End If
            sHtml &= "</td>"
            sHtml &= "</tr>"
        Next
        ph.Controls.Add(New LiteralControl(sHtml))
        sHtml = ""
        ' With no rows, the table placeholder is hidden and a message is shown.
        If dt.Rows.Count = 0 Then
            phTable.Visible = False
            phNoItem.Controls.Add(New LiteralControl("<div class=""noitem"">Není nalezený žádný článek.</div>"))
        End If
    End Sub

    Private Sub cmdNovy_Click(sender As Object, e As EventArgs) Handles cmdNovy.Click
        ' Goes to the edit page with no id prefix.
        Response.Redirect(Me.sAdresaUpravit)
    End Sub

    Sub UlozitZaznam()
        ' Apostrophes are doubled so the text stays inside the SQL string literals; only the
        ' current language's columns change.
        DB.ExecuteCommand("UPDATE [o-nas].[zaznam] SET " &
                          "nadpis" & _Language & " = '" & txtNadpis.Text.Replace("'", "''") & "', " &
                          "text" & _Language & " = '" & txtText.Text.Replace("'", "''") & "' WHERE id = " & Me.sStrankaID, "")
        'ulozit linky
        Links.SaveLink(CInt(Me.sStrankaID), 0, txtTitle.Text, txtLink.Text, txtHorniMenuText.Text, txtDescription.Text, "")
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        UlozitZaznam()
        ' The notice is set before the redirect.
        _NotifyText = "Nastavení stránky je uložené."
        Response.Redirect(Me.sAdresaSave)
    End Sub

End Class
