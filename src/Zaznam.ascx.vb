''' <summary>
''' Loads and saves the heading and text of one row of sTable in the current _Language, plus its
''' link settings through Links. A hosting page can set the public fields before Load runs. The
''' first request fills the boxes, and the save button writes them back and redirects to
''' sAdresaSave.
''' </summary>
Public Class UvodniStrana_Zaznam
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Default target row is 100. UlozitZaznam converts this with CInt, so it must be numeric when
    ''' saving.
    ''' </summary>
    Public sID As String = "100"
    Public sAdresaSave As String = "/Uvodni-strana.html"
    Public sAdresaStorno As String = "/Uvodni-strana.html"
    Public sTable As String = "[uvodni-strana].[zaznam]"
    Public bShowLocalization As Boolean = True
    Public bPovolitVerzeFotografii As Boolean = True

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        cmdSave.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání záznamu...');")
        If IsPostBack = False Then
            NacistData()
        End If
        txtNadpis.Focus()
    End Sub

    Sub NacistData()
        If sID = "" Then
            Exit Sub
        End If
        Dim dt As DataTable = DB.ExecuteSelectCommand("SELECT * FROM " & sTable & " WHERE id = '" & sID.Replace("'", "''") & "'", "")
        If dt.Rows.Count > 0 Then
            With dt.Rows(0)
                txtNadpis.Text = .Item("nadpis" & _Language)
                txtText.Text = .Item("text" & _Language)
                ' This reads as (_Language = "cz") = False. For any other language, the Czech
                ' values appear beside the boxes as a reference. For Czech, those labels are
                ' hidden.
                If _Language = "cz" = False Then
                    lblNadpis.Text = .Item("nadpiscz")
                    lblText.Text = .Item("textcz")
                Else
                    ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
                End If

            End With
        Else
            ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
        End If
        Links.LoadLink(sID, 0, txtTitle.Text, txtLink.Text, txtHorniMenuText.Text, txtDescription.Text, "")
    End Sub

    Sub UlozitZaznam()
        DB.ExecuteCommand("UPDATE " & sTable & " SET nadpis" & _Language & " = '" & Docs._PrevestTextNaBezpecny(txtNadpis.Text) & "', text" & _Language & " = '" & Docs._PrevestTextNaBezpecny(txtText.Text) & "' WHERE id = " & CInt(sID), "")
        ' An empty title or link falls back to the heading before SaveLink, so a record saved with
        ' only a heading still gets both.
        If txtTitle.Text = "" Then
            txtTitle.Text = txtNadpis.Text
        End If
        If txtLink.Text = "" Then
            txtLink.Text = txtNadpis.Text
        End If
        Links.SaveLink(sID, 0, txtTitle.Text, txtLink.Text, txtHorniMenuText.Text, txtDescription.Text, "")
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        UlozitZaznam()
        _NotifyText = "Nastavení stránky je uložené."
        Response.Redirect(sAdresaSave)
    End Sub
End Class
