Imports System.Data.SqlClient

Public Class Lide_podnadpis_upravit
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' Must be assigned by the hosting page before Load, because Page_Load uses it on every
    ''' request.
    ''' </summary>
    Public cTitle As Title

    ''' <summary>
    ''' Empty means a new row, and "0" from the query string is treated the same way. Saving a new
    ''' row replaces it with the inserted id.
    ''' </summary>
    Public sID As String
    Public sAdresaSave As String = "/Lide-seznam.html"
    Public sAdresaStorno As String = "/Lide-seznam.html"
    ''' <summary>
    ''' Inserted verbatim into every SQL statement of this control.
    ''' </summary>
    Public sTable As String = "[kontakt].[lide]"
    Public bShowLocalization As Boolean = True

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        cmdSave.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání záznamu...');")

        'nazev stranky
        cTitle._Nadpis("Lidé")

        sID = Request.QueryString("id")
        lblBC.Text = "<a href=""/Lide-seznam.html"">Lidé</a>"

        ' This runs before "0" is cleared, so only a missing id defaults the visibility box to
        ' checked.
        If sID = "" Then chkZobrazit.Checked = True

        'zjisteni noveho/upravovaneho zaznamu
        If sID = "0" Then sID = ""

        If sID <> "" Then
            sID = Request.QueryString("id")
            lblCaption.Text = "Lidé - podnadpis"
            cTitle._Podnadpis("upravit")


        Else
            lblCaption.Text = "Lidé - podnadpis"
            cTitle._Podnadpis("nový podnadpis")
            lblBC.Text += "➞ Nový podnadpis"
        End If

        'pri nacteni stranky
        If Not IsPostBack Then
            ' This is skipped on postback so that the user's edits in the boxes survive until
            ' cmdSave_Click saves them.
            NacistData()
        End If

        txtNadpis.Focus()
    End Sub

    Sub NacistData()
        If sID = "" Then
            ' With no existing row there is no Czech podnadpis to display, so the localisation
            ' labels are hidden on the client.
            ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
            Return
        End If

        Dim dt As DataTable
        dt = DB.ExecuteSelectCommand("SELECT * FROM " & sTable & " WHERE id = '" & sID.Replace("'", "''") & "'", "")
        If dt.Rows.Count = 0 Then Return
        With dt.Rows(0)
            ' The language suffix picks the column. For example, language "cz" gives podnadpiscz
            ' and zobrazitcz. The iszluty flag has no suffix and is shared by all languages.
            txtNadpis.Text = .Item("podnadpis" & Properties._Language)

            chkIszluty.Checked = .Item("iszluty")
            chkZobrazit.Checked = .Item("zobrazit" & Properties._Language)

            ' If no subtitle exists yet in this language, the breadcrumb shows the Czech one.
            If txtNadpis.Text <> "" Then
                lblBC.Text &= "➞ " & System.Web.HttpUtility.HtmlEncode(txtNadpis.Text)
            Else
                lblBC.Text &= "➞ " & System.Web.HttpUtility.HtmlEncode(.Item("podnadpiscz"))
            End If

            ' Non-Czech editors see the Czech subtitle as a reference, and Czech editors get the
            ' labels hidden.
            If Properties._Language <> "cz" Then
                lblNadpis.Text = System.Web.HttpUtility.HtmlEncode(.Item("podnadpiscz"))
            Else
                ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
            End If
        End With

    End Sub

    Sub UlozitZaznam()
        If sID = "" Then
            ' Stays 1 when max(sort) is DBNull for an empty table, because the failed addition is
            ' swallowed. A maximum of 7 yields 8.
            Dim iSort As Int16 = 1
            Dim dt As DataTable = DB.ExecuteSelectCommand("SELECT max(sort) FROM " & sTable, "")
            Try
                iSort = dt.Rows(0)(0) + 1
            Catch ex As Exception

            End Try
            ' typ 2 marks this row as a subtitle, while the title control inserts typ 1.
            DB.ExecuteCommand("INSERT INTO " & sTable & " (typ, sort) VALUES (2, " & iSort & ")", "")
            ' The row just inserted is taken to be the one with the highest id.
            dt = DB.ExecuteSelectCommand("SELECT max(id) FROM " & sTable, "")
            sID = dt.Rows(0)(0)
        End If

        ' Writes the subtitle and visibility for the current language plus the
        ' language-independent iszluty flag. Boolean values appear in the SQL as 'True' or
        ' 'False'.
        DB.ExecuteCommand("UPDATE " & sTable & " SET podnadpis" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtNadpis.Text) & "', " &
                          "iszluty = '" & chkIszluty.Checked & "', " &
                          "zobrazit" & Properties._Language & " = '" & chkZobrazit.Checked & "' " &
                          "WHERE id = '" & sID.Replace("'", "''") & "'",
                          ""
                         )


    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        ' The row is saved before the redirect, because Response.Redirect ends the request.
        UlozitZaznam()
        Response.Redirect(sAdresaSave)
    End Sub

    Private Sub cmdStorno_Click(sender As Object, e As EventArgs) Handles cmdStorno.Click
        Response.Redirect(sAdresaStorno)
    End Sub

End Class
