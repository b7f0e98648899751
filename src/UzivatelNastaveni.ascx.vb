Imports System.Data.SqlClient

Public Class GlobalPage_UzivatelNastaveni
    Inherits System.Web.UI.UserControl

    Public sID As String
    Public sAdresaSave As String = gadrUzivatelSeznam
    Public sTable As String = "[users].[list]"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        cmdSave.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání nastavení...');")
        ' Loaded only on the first request, so the save handler reads what the user typed, not the
        ' stored values.
        If Not IsPostBack Then NacistData()
    End Sub

    Public Sub NacistData()
        ' Val turns an unset or non-numeric sID into 0 before the lookup.
        Dim cTable As DataTable = DB.ExecuteSelectCommand("SELECT * FROM " & sTable & " WHERE id = @id", "", {New SqlParameter("@id", CInt(Val(sID)))})
        If cTable.Rows.Count = 0 Then Exit Sub
        Dim row As DataRow = cTable.Rows(0)

        txtName.Text = row("name")
        txtUserName.Text = row("username")
    End Sub

    ''' <summary>
    ''' The password is changed only when a new one is typed, because the field does not show the
    ''' stored one.
    ''' </summary>
    Public Sub UlozitZaznam()
        ' Name and username are always written, even when left empty.
        Dim sSet As String = "name = @name, username = @username"
        If txtPassword.Text <> "" Then sSet &= ", password = @password"
        DB.ExecuteCommand("UPDATE " & sTable & " SET " & sSet & " WHERE id = @id", "", {
                          New SqlParameter("@name", txtName.Text),
                          New SqlParameter("@username", txtUserName.Text),
                          New SqlParameter("@password", Docs._HashHesla(txtPassword.Text)),
                          New SqlParameter("@id", CInt(Val(sID)))})
        ' The comparison is of strings, so sID must be written exactly as _UserID is; when users
        ' edit themselves, the cached _UserName and _UserRealName follow the new values.
        If sID = _UserID Then
            _UserName = txtUserName.Text
            _UserRealName = txtName.Text
        End If
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        UlozitZaznam()
        _NotifyText = "Nastavení uživatele je uložené."
        Response.Redirect(sAdresaSave)
    End Sub

End Class
