' Builds the HTML rows of a list of contacts, headings and subheadings from one table, ordered by
' its sort column, and shows a message instead of the table when there are none. Page_Load builds
' the rows on every request, adds a loading message to the new-record button and then passes the
' table name to the sort helper. The typ column picks the row layout: 0 is a contact, 1 a heading
' and 2 a subheading. Localized columns are read by appending _Language to a base column name, and
' an empty value falls back to the cz column. The three buttons redirect to the edit pages without
' an id, so a new record is created.
Imports System.Web.UI

Public Class Lide_seznam
    Inherits UserControl

    ''' <summary>
    ''' Appended after "/id-&lt;id&gt;" to form contact edit links, so id 5 gives
    ''' "/id-5/Lide-upravit.html". The new-contact button also redirects here without an id.
    ''' </summary>
    Public sAdresaUpravit As String = "/Lide-upravit.html"
    ''' <summary>
    ''' Used for the delete links of all three row types, not only contacts.
    ''' </summary>
    Public sAdresaOdstranit As String = "/Lide-odstranit.html"
    Public sAdresaSave As String = "/Lide-seznam.html"
    ''' <summary>
    ''' Concatenated into the SELECT, so the table needs id, typ and sort columns plus the
    ''' per-language columns read below.
    ''' </summary>
    Public sTable As String = "[kontakt].[lide]"
    Public bShowLocalization As Boolean = True


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Runs on every load, including postbacks, before the button click handlers that then
        ' redirect.
        NacistZaznamy()

        cmdNovy.Attributes.Add("onclick", "ShowPopInfo('Probíhá načítání stránky...');")

        Dim oItemsSort As New ZenvoTix.SortItems
        oItemsSort.InsertSorting(sTable, ZenvoTix.SortItems.eRazeni.Tabulka)

    End Sub

    Public Sub NacistZaznamy()
        Dim sHtml As String = ""
        ' Ordering by sort sets the display order of the rows.
        Dim dt As DataTable = DB.ExecuteSelectCommand("SELECT * FROM " & sTable & " ORDER BY sort", "")

        For Each dataRow As DataRow In dt.Rows
            ' Each row's id is "sort" plus the record id, for example sort5.
            sHtml &= "<tr id=""sort" & dataRow("id") & """>"
            ' A typ other than 0, 1 or 2 still yields a row, but an empty one.
            If dataRow("typ") = 0 Then
                sHtml &= "<td class=""item-edit first""><a href=""/id-" & dataRow("id") & sAdresaUpravit & """>Upravit</a></td>"
                sHtml &= "<td class=""item-edit""><a href=""#"" onclick=""ConfirmDelete('Odstranit kontakt', 'Opravdu chcete odstranit kontakt?','/id-" & dataRow("id") & sAdresaOdstranit & "','','');return false;"">Odstranit</a></td>"
                sHtml &= "<td class=""pointer"">"
                ' A false zobrazit value for the current language becomes the string "False", and
                ' the row then gets a red label.
                If dataRow("zobrazit" & _Language) = "False" Then
                    sHtml &= "<span class=""label label-red""> </span>&nbsp;"
                End If
                Dim sJmeno As String = Html(dataRow("jmeno" & _Language))
                ' An empty localized name shows the cz name in a lokalizace-empty span instead.
                If dataRow("jmeno" & _Language) = "" Then
                    sJmeno = "<span class=""lokalizace-empty"">" & Html(dataRow("jmenocz")) & "</span>"
                End If
                If dataRow("titul1" & _Language) <> "" Then
                    sHtml &= Html(dataRow("titul1" & _Language)) & " "
                End If

                sHtml &= sJmeno

                If dataRow("titul2" & _Language) <> "" Then
                    sHtml &= " " & Html(dataRow("titul2" & _Language))
                End If
                sHtml &= "</td>"
                ' The address is encoded both in the mailto link and in its text.
                sHtml &= "<td class=""pointer""><a href=""mailto:" & Html(dataRow("email")) & """>" & Html(dataRow("email")) & "</a></td>"
                sHtml &= "<td class=""pointer"">" & Html(dataRow("telefon")) & "</td>"
                sHtml &= "<td class=""pointer"">" & Html(dataRow("mobil")) & "</td>"

                sHtml &= "<td class=""pointer"">Kontakt</td>"
            ElseIf dataRow("typ") = 1 Then
                ' Heading edit links use a fixed page rather than sAdresaUpravit.
                sHtml &= "<td class=""item-edit first""><a href=""/id-" & dataRow("id") & "/Lide-nadpis-upravit.html" & """>Upravit</a></td>"
                sHtml &= "<td class=""item-edit""><a href=""#"" onclick=""ConfirmDelete('Odstranit nadpis', 'Opravdu chcete odstranit nadpis?','/id-" & dataRow("id") & sAdresaOdstranit & "','','');return false;"">Odstranit</a></td>"

                sHtml &= "<td class=""pointer"">"
                If dataRow("zobrazit" & _Language) = "False" Then
                    sHtml &= "<span class=""label label-red""> </span>&nbsp;"
                End If
                Dim sNadpis As String = Html(dataRow("nadpis" & _Language))
                If dataRow("nadpis" & _Language) = "" Then
                    sNadpis = "<span class=""lokalizace-empty"">" & Html(dataRow("nadpiscz")) & "</span>"
                End If
                sHtml &= sNadpis & "</td>"
                ' The colspan of 3 fills the email, phone and mobile columns, so heading rows keep
                ' the contact row width.
                sHtml &= "<td class=""pointer"" colspan=""3""></td>"
                sHtml &= "<td class=""pointer"">Nadpis</td>"
            ElseIf dataRow("typ") = 2 Then
                sHtml &= "<td class=""item-edit first""><a href=""/id-" & dataRow("id") & "/Lide-podnadpis-upravit.html" & """>Upravit</a></td>"
                sHtml &= "<td class=""item-edit""><a href=""#"" onclick=""ConfirmDelete('Odstranit podnadpis', 'Opravdu chcete odstranit podnadpis?','/id-" & dataRow("id") & sAdresaOdstranit & "','','');return false;"">Odstranit</a></td>"

                sHtml &= "<td class=""pointer"">"
                If dataRow("zobrazit" & _Language) = "False" Then
                    sHtml &= "<span class=""label label-red""> </span>&nbsp;"
                End If
                Dim sPodnadpis As String = Html(dataRow("podnadpis" & _Language))
                If dataRow("podnadpis" & _Language) = "" Then
                    sPodnadpis = "<span class=""lokalizace-empty"">" & Html(dataRow("podnadpiscz")) & "</span>"
                End If
                sHtml &= sPodnadpis & "</td>"
                sHtml &= "<td class=""pointer"" colspan=""3""></td>"
                sHtml &= "<td class=""pointer"">Podnadpis</td>"

            End If
            sHtml &= "</tr>"
        Next


        ' All rows are added at once as a single literal.
        ph.Controls.Add(New LiteralControl(sHtml))
        sHtml = ""

        ' With no rows, the table is hidden and a notice is shown instead.
        If dt.Rows.Count = 0 Then
            phTable.Visible = False
            phNoItem.Controls.Add(New LiteralControl("<div class=""noitem"">Není nalezený žádný kontakt.</div>"))
        End If

    End Sub


    Private Function Html(ByVal oValue As Object) As String
        ' Convert.ToString turns DBNull into an empty string before encoding, so null columns
        ' render as nothing.
        Return Server.HtmlEncode(Convert.ToString(oValue))
    End Function

    Private Sub cmdNovy_Click(sender As Object, e As EventArgs) Handles cmdNovy.Click
        Response.Redirect(sAdresaUpravit)
    End Sub
    Private Sub cmdNovy_nadpis_Click(sender As Object, e As EventArgs) Handles cmdNovy_nadpis.Click
        Response.Redirect("/Lide-nadpis-upravit.html")
    End Sub
    Private Sub cmdNovy_podnadpis_Click(sender As Object, e As EventArgs) Handles cmdNovy_podnadpis.Click
        Response.Redirect("/Lide-podnadpis-upravit.html")
    End Sub


End Class
