Imports System.Web.UI

Public Class Sluzby_Seznam
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Id of the one [sluzby].[zaznam] row this control edits; it must stay numeric, because CInt
    ''' converts it for Links.LoadLink and Links.SaveLink.
    ''' </summary>
    Dim sStrankaID As String = "300"
    Public sAdresaUpravit As String = "/Sluzby-upravit.html"
    Public sAdresaOdstranit As String = "/Sluzby-odstranit.html"
    Public sAdresaSave As String = "/Sluzby-seznam.html"
    Public sTable As String = "[sluzby].[list]"
    Public bShowLocalization As Boolean = True

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Fields are filled only on first load, so posted edits are not overwritten before
        ' cmdSave_Click reads them; the list is rebuilt on every request.
        If Not IsPostBack Then NacistData()
        NacistZaznamy()

        cmdNovy.Attributes.Add("onclick", "ShowPopInfo('Probíhá načítání stránky...');")
        cmdSave.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání záznamu...');")

        Dim objSort As New ZenvoTix.SortItems()
        objSort.InsertSorting(sTable, ZenvoTix.SortItems.eRazeni.Tabulka)
    End Sub

    Sub NacistData()
        Dim objTable As DataTable = DB.ExecuteSelectCommand("SELECT * FROM [sluzby].[zaznam] WHERE id = " & sStrankaID, "")
        Dim objRow As DataRow = objTable.Rows(0)
        ' Column names are built from the language code, e.g. language "en" reads nadpisen and
        ' texten.
        txtNadpis.Text = objRow("nadpis" & Properties._Language)
        txtText.Text = objRow("text" & Properties._Language)

        ' For languages other than cz the Czech title and text are shown as reference labels; for
        ' cz a client script hides those labels.
        If Properties._Language <> "cz" Then
            lblNadpis.Text = objRow("nadpiscz")
            lblText.Text = objRow("textcz")
        Else
            ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
        End If

        Links.LoadLink(CInt(sStrankaID), 0, txtTitle.Text, txtLink.Text, txtHorniMenuText.Text, txtDescription.Text, "")
    End Sub

    Sub NacistZaznamy()
        Dim sHtml As String = ""

        ' Rows are read in the order of their sort column.
        Dim objTable As DataTable = DB.ExecuteSelectCommand("SELECT * FROM " & sTable & " ORDER BY sort", "")
        For Each objRow As DataRow In objTable.Rows

            ' Each row's id is "sort" plus the record id, e.g. id 7 gives sort7, and its edit link
            ' becomes /id-7/Sluzby-upravit.html.
            sHtml &= "<tr id=""sort" & objRow("id") & """>"
            sHtml &= "<td class=""item-edit first""><a href=""/id-" & objRow("id") & sAdresaUpravit & """>Upravit</a></td>"
            sHtml &= "<td class=""item-edit""><a href=""#"" onclick=""ConfirmDelete('Odstranit článek', 'Opravdu chcete odstranit článek?','/id-" & objRow("id") & sAdresaOdstranit & "','','');return false;"">Odstranit</a></td>"

            sHtml &= "<td class=""pointer"">"

            ' The value is compared as the text "False"; a hidden record gets a red marker before
            ' its title.
            If objRow("zobrazit" & Properties._Language) = "False" Then sHtml &= "<span class=""label label-red""> </span>&nbsp;"
            ' An empty localized title falls back to the Czech title in a lokalizace-empty span;
            ' only the in-memory row changes.
            If objRow("nadpis" & Properties._Language) = "" Then
                objRow("nadpis" & Properties._Language) = "<span class=""lokalizace-empty"">" & objRow("nadpiscz") & "</span>"
            End If

            sHtml &= objRow("nadpis" & Properties._Language) & "</td>"
            sHtml &= "</tr>"
        Next
        ph.Controls.Add(New LiteralControl(sHtml))

        sHtml = ""
        ' With no rows the table is hidden and a no-items message shown.
        If objTable.Rows.Count = 0 Then
            phTable.Visible = False
            phNoItem.Controls.Add(New LiteralControl("<div class=""noitem"">Není nalezený žádný článek.</div>"))
        End If
    End Sub

    Private Sub cmdNovy_Click(sender As Object, e As System.EventArgs) Handles cmdNovy.Click
        Response.Redirect(sAdresaUpravit)
    End Sub

    Sub UlozitZaznam()
        ' Only the current language's columns are written, so other translations stay unchanged;
        ' single quotes are doubled inside the SQL literals.
        DB.ExecuteCommand("UPDATE [sluzby].[zaznam] SET nadpis" & Properties._Language & " = '" & txtNadpis.Text.Replace("'", "''") & "', text" & Properties._Language & " = '" & txtText.Text.Replace("'", "''") & "' WHERE id = " & sStrankaID, "")

        Links.SaveLink(CInt(sStrankaID), 0, txtTitle.Text, txtLink.Text, txtHorniMenuText.Text, txtDescription.Text, "")
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As System.EventArgs) Handles cmdSave.Click
        UlozitZaznam()
        Properties._NotifyText = "Nastavení stránky je uložené."
        ' The redirect makes a fresh non-postback request, so NacistData reloads the saved values.
        Response.Redirect(sAdresaSave)
    End Sub
End Class
