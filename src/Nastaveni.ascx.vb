Partial Public Class Nastaveni
    Inherits System.Web.UI.UserControl

    Public cTitle As Title
    ''' <summary>
    ''' The key of the single row that both NacistData and UlozitZaznam work on; the SELECT puts it
    ''' in quotes, while the UPDATE places it unquoted.
    ''' </summary>
    Public sID As String = "900"
    Public sAdresaSave As String = "/Nastaveni.html"
    Public sTable As String = "[nastaveni].[zaznam]"
    Public bShowLocalization As Boolean = True

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        cmdSave.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání nastavení...');")

        ' Data is loaded only on the first request, so a postback keeps the user's edits in the
        ' text boxes for cmdSave_Click to store.
        If Not IsPostBack Then NacistData()

    End Sub

    Public Sub NacistData()

        ' Column names are built by adding the current language code, so with "cz" the title
        ' column is titulekcz. If no row matches, the boxes keep their markup defaults.
        Dim cTable As DataTable = DB.ExecuteSelectCommand("SELECT * FROM " & sTable & " WHERE id = '" & sID & "'", "")
        If cTable.Rows.Count = 0 Then Exit Sub
        Dim row As DataRow = cTable.Rows(0)

        txtEmail.Text = row("email")
        txtPopis.Text = row("description" & Properties._Language)
        txtTitulek.Text = row("titulek" & Properties._Language)
        txtDodatek.Text = row("dodatek" & Properties._Language)

    End Sub

    Public Sub UlozitZaznam()
        ' Only the current language's columns are written, so other languages' texts stay as they
        ' were. Each value passes through Docs._PrevestTextNaBezpecny before it is quoted.
        DB.ExecuteCommand("UPDATE " & sTable & " SET email = '" & Docs._PrevestTextNaBezpecny(txtEmail.Text) & "', titulek" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtTitulek.Text) & "', dodatek" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtDodatek.Text) & "', description" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtPopis.Text) & "' WHERE id = " & sID, "")
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        UlozitZaznam()
        Properties._NotifyText = "Nastavení stránky je uložené."
        ' Redirect ends this postback, and the target page loads as a fresh request, which runs
        ' NacistData again.
        Response.Redirect(sAdresaSave)
    End Sub

End Class
