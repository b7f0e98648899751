Imports Telerik.Web.UI

Public Class Prihlasit
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs the shared initialization first on every load and focuses the user name box. A pending
    ''' notification is queued as a script only once, because the text is cleared right after it is
    ''' added.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call Admin.Init.Initialize()

        txtUserName.Focus()

        If _NotifyText <> "" Then
            ajax.ResponseScripts.Add("ShowNotify('" & _NotifyText & "', 5, 0);")
            _NotifyText = ""
        End If
    End Sub


    ''' <summary>
    ''' Each failed check ends the request through Response.Redirect, which by default stops the
    ''' method there. Later steps can therefore assume that every earlier check passed.
    ''' </summary>
    Private Sub cmdPrihlasit_Click(sender As Object, e As EventArgs) Handles cmdPrihlasit.Click
        Dim sSQL As String

        If txtName.IsValid = False Then Response.Redirect("http://www.google.com")

        'zkontroluje se vstup, že neobsahuje žádnou zakázanou hodnotu - mezera, apostrof
        If txtUserName.Text.Contains(" ") Then Response.Redirect("/Prihlasit.html")
        If txtPassword.Text.Contains(" ") Then Response.Redirect("/Prihlasit.html")
        If txtUserName.Text.Contains("'") Then Response.Redirect("/Prihlasit.html")
        If txtPassword.Text.Contains("'") Then Response.Redirect("/Prihlasit.html")

        'Defaultní uživatel - uživatel ZenvoTix, jen když je jeho heslo nastavené ve Web.config
        Dim sDefaultHeslo As String = System.Configuration.ConfigurationManager.AppSettings("DefaultUserPassword")
        ' The built-in account works only while the configured password is non-empty, so a blank
        ' setting turns it off. It sets fixed session values and never queries the database.
        If txtUserName.Text = "zenvotix" And sDefaultHeslo <> "" And txtPassword.Text = sDefaultHeslo Then
            _UserID = "999"
            _UserName = "PC Solution"
            _UserRealName = "PC Solution"
            Response.Redirect("/Default.aspx")
        End If

        'Kontrola existujícího uživatele
        sSQL = "SELECT * FROM [users].[list] "
        sSQL &= "WHERE username = @username"
        Dim dt As DataTable = DB.ExecuteSelectCommand(sSQL, "", {New SqlParameter("@username", txtUserName.Text)})
        ' OrElse keeps the password check from reading row 0 when no user matched. Both failures
        ' give the same message and return to the login page.
        If dt.Rows.Count = 0 OrElse Not Docs._OveritHeslo(txtPassword.Text, CStr(dt.Rows(0).Item("password"))) Then
            _NotifyText = "Uživatelské jméno nebo heslo není správně zadané."
            Response.Redirect("/Prihlasit.html")
        End If
        Dim dr As DataRow = dt.Rows(0)
        'Heslo uložené ještě bez hashe se nahradí hashem
        If CStr(dr.Item("password")) = txtPassword.Text Then DB.ExecuteCommand("UPDATE [users].[list] SET password = @password WHERE id = @id", "", {New SqlParameter("@password", Docs._HashHesla(txtPassword.Text)), New SqlParameter("@id", dr.Item("id"))})
        ' Copies the user's id, login and display name into the shared fields before going to the
        ' home page.
        _UserID = dr.Item("id")
        _UserName = dr.Item("username")
        _UserRealName = dr.Item("name")
        Response.Redirect("/Default.aspx")
    End Sub
End Class
