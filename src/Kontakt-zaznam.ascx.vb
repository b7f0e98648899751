Option Strict On
Option Explicit On

Imports System.Data
Imports System.Net.Mail
Imports System.Web
Imports System.Web.UI

Public Class Kontakt_zaznam
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' The row id, used as text in the SELECT and converted with CInt for the UPDATE and the link
    ''' calls, so it must hold a whole number; an empty value makes NacistData return without
    ''' loading anything.
    ''' </summary>
    Public sID As String = "500"
    ''' <summary>
    ''' Address that cmdSave_Click redirects to after a successful save.
    ''' </summary>
    Public sAdresaSave As String = "/Kontakt.html"
    Public sAdresaStorno As String = "/Kontakt.html"

    ''' <summary>
    ''' Table name pasted as-is into both the SELECT and the UPDATE, so it must already be a
    ''' complete, bracketed name.
    ''' </summary>
    Public sTable As String = "[kontakt].[zaznam]"
    Public bShowLocalization As Boolean = True
    Public bPovolitVerzeFotografii As Boolean = True


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Added on every load, so the button shows the saving popup on the client before its
        ' postback starts.
        Me.cmdSave.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání záznamu...');")

        ' propadne stránkou
        If (IsPostBack = False) Then
            ' Loading only on the first request keeps the values the user posted back from being
            ' overwritten by database values before cmdSave_Click saves them.
            NacistData()
        End If

        ' Nastaveni focusu
        txtNadpis.Focus()
    End Sub

    Public Sub NacistData()
        ' kontrola vstupu
        If sID = "" Then
            Exit Sub
        End If


        ' nacte data
        Dim row As DataRow

        Dim table As DataTable
        ' Every per-language column is read by appending Properties._Language to its base name,
        ' e.g. language "cz" reads "nadpiscz" and "textcz".
        table = DB.ExecuteSelectCommand("SELECT * FROM " & sTable & " WHERE id = '" & sID & "'", "")

        If (table.Rows.Count > 0) Then
            row = table.Rows(0)

            ' nacte data do controlu
            txtNadpis.Text = row("nadpis" & Properties._Language).ToString()
            txtText.Text = row("text" & Properties._Language).ToString()

            txtKancelar_brno.Text = row("kancelar_brno" & Properties._Language).ToString()
            txtKancelar_nachod.Text = row("kancelar_nachod" & Properties._Language).ToString()
            txtFakturacni_udaje.Text = row("fakturacni_udaje" & Properties._Language).ToString()


            ' vyplni popisky v nezavislem jazyce
            If Properties._Language <> "cz" Then
                ' For any other language the labels show the Czech text as a reference next to the
                ' editable translation.
                lblNadpis.Text = row("nadpiscz").ToString()
                lblText.Text = row("textcz").ToString()

                lblKancelar_brno.Text = row("kancelar_brnocz").ToString()
                lblKancelar_nachod.Text = row("kancelar_nachodcz").ToString()
                lblFakturacni_udaje.Text = row("fakturacni_udajecz").ToString()

            Else
                ' In Czech the reference labels would repeat the text boxes, so they are hidden on
                ' the client, the same as when no row is found.
                ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
            End If
            '/ vyplni popisky v nezavislem jazyce

            ' /nacte data do controlu
        Else

            ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
        End If
        ' /nacte data

        ' nacteni links
        Call Links.LoadLink(CInt(sID), 0, txtTitle.Text, txtLink.Text, txtHorniMenuText.Text, txtDescription.Text, "")
        '/ nacteni links
    End Sub

    Public Sub UlozitZaznam()
        ' ulozi vlastni zaznam
        Dim sSQL As String
        ' Only the current language's columns are written, so other translations of the same row
        ' stay unchanged; each text goes through Docs._PrevestTextNaBezpecny before being placed
        ' between quotes.
        sSQL = "UPDATE " & sTable & _
                " SET " & _
                    "nadpis" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtNadpis.Text) & "', " & _
                    "text" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtText.Text) & "', " & _
                    "kancelar_brno" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtKancelar_brno.Text) & "', " & _
                    "kancelar_nachod" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtKancelar_nachod.Text) & "', " & _
                    "fakturacni_udaje" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtFakturacni_udaje.Text) & "'" & _
                " WHERE id = " & sID
        DB.ExecuteCommand(sSQL, "")
        ' /ulozi vlastni zaznam

        ' ulozi link
        If (txtTitle.Text = "") Then txtTitle.Text = txtNadpis.Text
        ' Like the title above, an empty link text falls back to the heading, e.g. heading
        ' "Kontakt" with a blank link saves the link "Kontakt".
        If (txtLink.Text = "") Then txtLink.Text = txtNadpis.Text

        Links.SaveLink(CInt(sID), 0, txtTitle.Text, txtLink.Text, txtHorniMenuText.Text, txtDescription.Text, "")
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        UlozitZaznam()
        ' The message is stored in Properties._NotifyText before the redirect.
        Properties._NotifyText = "Nastavení stránky je uložené."

        ' Response.Redirect ends the current response, so nothing runs after this line.
        Response.Redirect(sAdresaSave)
    End Sub
End Class
