Imports Xunit

' Issue 4: the shell: login, logout, language, addresses, the home page editor.
<Collection("Site")>
Public Class ShellTests
    ''' <summary>
    ''' This is the collection's shared fixture, the one running site all these tests talk to.
    ''' </summary>
    Private ReadOnly _Site As SiteFixture

    Public Sub New(site As SiteFixture)
        _Site = site
    End Sub

    <Fact>
    Public Sub NotLoggedInGoesToLoginPage()
        Dim b As New Browser
        ' Both the root and a settings page send a visitor without a session to the login form.
        b.Get("/")
        Assert.Equal("/Prihlasit.html", b.Url.AbsolutePath)
        b.Get("/Nastaveni.html")
        Assert.Equal("/Prihlasit.html", b.Url.AbsolutePath)
        Assert.Contains("name=""txtUserName""", b.Html)
    End Sub

    <Fact>
    Public Sub LoginLandsOnHomePageEditorWithMenus()
        Dim b As New Browser
        b.Login()
        Assert.Equal("/Uvodni-strana.html", b.Url.AbsolutePath)
        ' Two menu entries, one per menu level, both link to the home page editor and are marked
        ' selected.
        Assert.Contains("<li class=""selected"" onclick=""location.href='/Uvodni-strana.html';"">Úvodní strana</li>", b.Html)
        Assert.Contains("<li class=""selected"" onclick=""location.href='/Uvodni-strana.html';"">Stránka</li>", b.Html)
        Assert.Contains("Administrator", b.Html)
    End Sub

    <Fact>
    Public Sub WrongLoginsAreRefused()
        Dim b As New Browser
        b.Login("admin", "wrong")
        Assert.Equal("/Prihlasit.html", b.Url.AbsolutePath)
        Assert.Contains("ShowNotify('Uživatelské jméno nebo heslo není správně zadané.', 5, 0);", b.Html)
        ' The notice shows once.
        b.Get("/Prihlasit.html")
        Assert.DoesNotContain("ShowNotify(", b.Html)

        ' A user name with a space is refused silently, with no notice.
        b.Login("ad min", Passwords.Admin)
        Assert.Equal("/Prihlasit.html", b.Url.AbsolutePath)
        Assert.DoesNotContain("ShowNotify(", b.Html)
        ' A password containing an apostrophe is refused and does not break the login.
        b.Login("admin", "x'x")
        Assert.Equal("/Prihlasit.html", b.Url.AbsolutePath)
        ' The built-in user logs in only with a password that Web.config sets, and it sets none.
        b.Login("zenvotix", "<DEFAULT_USER_PASSWORD>")
        Assert.Equal("/Prihlasit.html", b.Url.AbsolutePath)

        ' A robot that fills the field hidden from people is sent away.
        b.Get("/Prihlasit.html")
        ' The hidden field's name starts with txtName and may carry a suffix, so it is read from
        ' the page.
        Dim captcha As String = Browser.Attr(Text.RegularExpressions.Regex.Match(b.Html, "<input[^>]*name=""txtName[^""]*""[^>]*>").Value, "name")
        b.Post("cmdPrihlasit", New Dictionary(Of String, String) From {{"txtUserName", "admin"}, {"txtPassword", Passwords.Admin}, {captcha, "robot"}})
        ' The site redirects to another host. Send stops there and leaves Html empty.
        Assert.NotEqual("localhost", b.Url.Host)
        ' The refused robot got no session, so the editor still redirects to login.
        b.Get("/Uvodni-strana.html")
        Assert.Equal("/Prihlasit.html", b.Url.AbsolutePath)
    End Sub

    <Fact>
    Public Sub HomePageEditorSavesTextsAndSeoLinkInBothLanguages()
        Dim b As New Browser
        b.Login()
        ' Login lands on the home page editor, so this form is the one that gets saved.
        b.Post("ctl00$cmdSave", New Dictionary(Of String, String) From {
            {"ctl00$txtNadpis", "Vítejte"}, {"ctl00$txtText", "<p>Úvod</p>"},
            {"ctl00$txtTitle", "Titulek"}, {"ctl00$txtLink", "Domu"}, {"ctl00$txtDescription", "Popis"}})
        Assert.Equal("/Uvodni-strana.html", b.Url.AbsolutePath)
        Assert.Contains("ShowNotify('Nastavení stránky je uložené.', 5, 0);", b.Html)
        Dim f = b.Fields()
        Assert.Equal("Vítejte", f("ctl00$txtNadpis"))
        Assert.Equal("<p>Úvod</p>", f("ctl00$txtText"))
        Assert.Equal("Titulek", f("ctl00$txtTitle"))
        Assert.Equal("Domu", f("ctl00$txtLink"))
        Assert.Equal("Popis", f("ctl00$txtDescription"))
        b.Get("/Uvodni-strana.html")
        Assert.DoesNotContain("ShowNotify(", b.Html)

        ' English: the header says so, the editor shows the Czech texts beside empty English ones.
        b.Get("/ChangeLanguage.aspx?lang=en")
        Assert.Equal("/Uvodni-strana.html", b.Url.AbsolutePath)
        Assert.Contains("Angličtina", b.Html)
        Assert.Equal("", b.Fields()("ctl00$txtNadpis"))
        Assert.Contains(">Vítejte</span>", b.Html)
        ' The Czech page holds the address "Domu" already, so the English one gets a suffix.
        b.Post("ctl00$cmdSave", New Dictionary(Of String, String) From {{"ctl00$txtNadpis", "Welcome"}, {"ctl00$txtLink", "Domu"}})
        Assert.Equal("Welcome", b.Fields()("ctl00$txtNadpis"))
        ' The English page stores its address with the suffix "-1".
        Assert.Equal("Domu-1", b.Fields()("ctl00$txtLink"))

        b.Get("/ChangeLanguage.aspx?lang=cz")
        Assert.Contains("Čeština", b.Html)
        ' Switching back shows the Czech texts and the Czech address unchanged.
        Assert.Equal("Vítejte", b.Fields()("ctl00$txtNadpis"))
        Assert.Equal("Domu", b.Fields()("ctl00$txtLink"))

        ' Typed in, with no page to go back to, the switch lands on the home page editor.
        b.Url = Nothing
        b.Get("/ChangeLanguage.aspx?lang=en")
        Assert.Equal("/Uvodni-strana.html", b.Url.AbsolutePath)
        Assert.Contains("Angličtina", b.Html)
    End Sub

    <Fact>
    Public Sub UnknownAddressGoesToHomePageEditor()
        Dim b As New Browser
        b.Login()
        ' Any unknown address opens the home page editor for a logged-in user.
        b.Get("/Neznama-stranka.html")
        Assert.Equal("/Uvodni-strana.html", b.Url.AbsolutePath)
        Assert.Contains("name=""ctl00$txtNadpis""", b.Html)
    End Sub

    <Fact>
    Public Sub LogoutGoesToLoginPage()
        Dim b As New Browser
        b.Login()
        b.Get("/Odhlasit.html")
        Assert.Equal("/Prihlasit.html", b.Url.AbsolutePath)
        ' After logout the session is gone, so the editor redirects to login.
        b.Get("/Uvodni-strana.html")
        Assert.Equal("/Prihlasit.html", b.Url.AbsolutePath)
    End Sub
End Class
