Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

' Issue 8: the contact page, the people list, settings, messages and users.
<Collection("Site")>
Public Class ContactSettingsUsersTests
    ''' <summary>
    ''' Shared by every class in the "Site" collection, which xUnit runs one after another; the
    ''' tests use it to run SQL straight against the site's database (Sql, where $p0, $p1… take the
    ''' extra arguments in order) and to find where uploads are written (FotoPath).
    ''' </summary>
    Private ReadOnly _Site As SiteFixture

    Public Sub New(site As SiteFixture)
        _Site = site
    End Sub

    ''' <summary>
    ''' Writes the user straight into "users.list", bypassing the admin pages, with the password as
    ''' plain text and the display name name &amp; " Novak"; the trailing SELECT last_insert_rowid()
    ''' makes the command's result the new row's id, returned as text. The plain password is what
    ''' lets UserListGivesEditAndDeleteLinksToAdminOnly see it replaced by a PBKDF2 hash at the
    ''' first login.
    ''' </summary>
    Private Function NewUser(name As String, password As String) As String
        Return CStr(_Site.Sql("INSERT INTO ""users.list"" (name, username, password) VALUES ($p0, $p1, $p2); SELECT last_insert_rowid();", name & " Novak", name, password))
    End Function

    Private Shared Function Unique() As String
        ' The first 8 of the 32 hex digits of a new GUID, so names made in this run differ from
        ' rows that other tests or earlier runs left in the shared database, where a lookup by
        ' name such as Row would otherwise hit the wrong record.
        Return Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ' The people list row (its record id and its html) that shows the given text.
    Private Shared Function Row(html As String, text As String) As (Id As String, Html As String)
        ' Group 1 is the digits after "sort" in the row's id, and group 2 is the row's inner HTML.
        ' The tempered (?:(?!</tr>).)*? keeps the match inside one row, so text must occur before
        ' that row's own </tr>; without it, a match could start at an earlier row and run on to
        ' the text, giving that earlier row's id. The dot does not cross line breaks, so a row
        ' must sit on one line. For example, <tr id="sort42"><td>Jana x</td></tr> with text "Jana
        ' x" gives Id "42" and Html "<td>Jana x</td>". When several rows match, the first is
        ' returned.
        Dim m As Match = Regex.Match(html, "<tr id=""sort(\d+)"">((?:(?!</tr>).)*?" & Regex.Escape(text) & ".*?)</tr>")
        ' Fails here with the text named, rather than handing an empty id to the caller.
        Assert.True(m.Success, "no row with " & text)
        Return (m.Groups(1).Value, m.Groups(2).Value)
    End Function

    ' Opens the list, clicks one of its "new" buttons, saves the form with the one field filled.
    Private Shared Function NewPeopleRow(b As Browser, button As String, field As String, text As String, Optional more As Dictionary(Of String, String) = Nothing) As String
        ' Loads the list first, so the helper works whatever page b was left on.
        b.Get("/Lide-seznam.html")
        b.Post(button)
        ' more may be Nothing; when it is given, it is the caller's own dictionary and gets the
        ' field added to it.
        Dim v As Dictionary(Of String, String) = If(more, New Dictionary(Of String, String))
        v(field) = text
        b.Post("ctl00$cmdSave", v)
        ' Saving leads back to the list, where the new row is found by its text; that text should
        ' be unique (see Unique), because Row takes the first matching row.
        Assert.Equal("/Lide-seznam.html", b.Url.AbsolutePath)
        Return Row(b.Html, text).Id
    End Function

    <Fact>
    Public Sub ContactPageSavesTextsEditorFieldsAndSeo()
        Dim b As New Browser
        b.Login()
        b.Get("/Kontakt.html")
        ' Pairs of posted field name and value; ctl00$ is the prefix ASP.NET puts in the UniqueID
        ' of controls placed in a master page's content. The editor fields take HTML and are
        ' expected back exactly as posted.
        Dim saved = Values("ctl00$txtNadpis", "Kontaktujte nás", "ctl00$txtText", "Jsme tu pro vás",
            "ctl00$txtKancelar_nachod", "<p>Náchod, Hlavní 1</p>", "ctl00$txtKancelar_brno", "<p>Brno, Dlouhá 2</p>",
            "ctl00$txtFakturacni_udaje", "<p>IČ 12345678</p>", "ctl00$txtHorniMenuText", "Kontakt",
            "ctl00$txtTitle", "Kontakty firmy", "ctl00$txtLink", "kontakty", "ctl00$txtDescription", "Kde nás najdete")
        b.Post("ctl00$cmdSave", saved)
        Assert.Equal("/Kontakt.html", b.Url.AbsolutePath)
        ' The success message comes as a ShowNotify script call in the returned page.
        Assert.Contains("ShowNotify('Nastavení stránky je uložené.', 5, 0);", b.Html)
        Dim f = b.Fields()
        ' Each posted value is read back from the form as the page renders it after the save,
        ' which shows it was both stored and loaded again.
        For Each kv In saved
            Assert.Equal(kv.Value, f(kv.Key))
        Next
    End Sub

    <Fact>
    Public Sub NewContactIsSavedWithPhotoUploadedAndDeleted()
        Dim b As New Browser
        b.Login()
        b.Get("/Lide-seznam.html")
        ' cmdNovy leads to the edit page with no id in its address, that is, a record not yet
        ' saved.
        b.Post("ctl00$cmdNovy")
        Assert.Equal("/Lide-upravit.html", b.Url.AbsolutePath)
        Dim name As String = "Petr " & Unique()
        Dim typed = Values("ctl00$txtTitul1", "Ing.", "ctl00$txtJmeno", name, "ctl00$txtTitul2", "Ph.D.",
            "ctl00$txtEmail", "petr@firma.example", "ctl00$txtTelefon", "491 100 200", "ctl00$txtMobil", "603 300 400",
            "ctl00$txtPoznamka", "Obchodní ředitel")
        ' Choosing a file posts the form at once (fUploaded): the new contact is saved first.
        b.Post("", typed, {("ctl00$cmdFoto1", "portret.png", Pictures.Png(400, 300))})
        ' After the upload, the address carries the new record's id (/id-N/Lide-upravit.html);
        ' with no match the id is empty, which fails the next check.
        Dim id As String = Regex.Match(b.Url.AbsolutePath, "^/id-(\d+)/Lide-upravit.html$").Groups(1).Value
        Assert.NotEqual("", id)
        Dim f = b.Fields()
        For Each kv In typed
            Assert.Equal(kv.Value, f(kv.Key))
        Next
        ' The contact is shown, although chkZobrazit was not among the typed values.
        Assert.Equal("on", f("ctl00$chkZobrazit"))
        ' The upload is stored under Lide/<id>/v1, in three thumbnail folders, each keeping the
        ' file's name.
        Dim folder As String = Path.Combine(_Site.FotoPath, "Lide", id, "v1")
        ' The page shows the Nahled2 thumbnail by an absolute address on the test site's host and
        ' port.
        Assert.Contains("<img src=""http://localhost:17330/Foto/Lide/" & id & "/v1/Nahled2/portret.png""", b.Html)
        For Each thumb In {"Nahled1", "Nahled2", "Nahled3"}
            Assert.True(File.Exists(Path.Combine(folder, thumb, "portret.png")), thumb)
        Next
        ' Once a photo is in place, the file input is replaced by its delete control.
        Assert.DoesNotContain("type=""file""", b.Html)

        ' DirectoryDelete leaves files younger than a second.
        Threading.Thread.Sleep(1100)
        ' A postback that names cmdFoto1Delete in __EVENTTARGET, the form ASP.NET's __doPostBack
        ' uses for a link button's click.
        b.Post("", Values("__EVENTTARGET", "ctl00$cmdFoto1Delete"))
        Assert.Equal("/id-" & id & "/Lide-upravit.html", b.Url.AbsolutePath)
        Assert.DoesNotContain("/Foto/Lide/" & id & "/", b.Html)
        Assert.Contains("type=""file""", b.Html)
        ' Deleting the only photo removes the record's whole folder, not just its v1.
        Assert.False(Directory.Exists(Path.Combine(_Site.FotoPath, "Lide", id)))

        ' Saving after the photo changes keeps the contact that the upload made: the list row has
        ' the same id, so no second record was added.
        b.Post("ctl00$cmdSave")
        Assert.Equal("/Lide-seznam.html", b.Url.AbsolutePath)
        Dim r = Row(b.Html, name)
        Assert.Equal(id, r.Id)
        Assert.Contains("Ing. " & name & " Ph.D.</td>", r.Html)
        ' The e-mail is a mailto link, and phone, mobile and the row type "Kontakt" fill the next
        ' cells in that order.
        Assert.Contains("<a href=""mailto:petr@firma.example"">petr@firma.example</a></td><td class=""pointer"">491 100 200</td><td class=""pointer"">603 300 400</td><td class=""pointer"">Kontakt</td>", r.Html)
    End Sub

    <Fact>
    Public Sub ContactIsEdited()
        Dim b As New Browser
        b.Login()
        Dim name As String = "Jana " & Unique()
        ' The e-mail goes through NewPeopleRow's extra values, so the contact is saved with two
        ' fields.
        Dim id As String = NewPeopleRow(b, "ctl00$cmdNovy", "ctl00$txtJmeno", name, Values("ctl00$txtEmail", "jana@firma.example"))
        b.Get("/id-" & id & "/Lide-upravit.html")
        Assert.Equal(name, b.Fields()("ctl00$txtJmeno"))
        Assert.Equal("jana@firma.example", b.Fields()("ctl00$txtEmail"))
        ' Renames the contact, adds a mobile number and sends chkZobrazit as Nothing, which leaves
        ' the box out of the post as a browser does for an unticked checkbox; the server stores
        ' that as hidden.
        b.Post("ctl00$cmdSave", Values("ctl00$txtJmeno", name & " Mala", "ctl00$txtMobil", "777 888 999", "ctl00$chkZobrazit", Nothing))
        Dim r = Row(b.Html, name & " Mala")
        Assert.Equal(id, r.Id)
        Assert.Contains("777 888 999", r.Html)
        ' A hidden row is marked in the list.
        Assert.Contains("<span class=""label label-red""> </span>", r.Html)
        b.Get("/id-" & id & "/Lide-upravit.html")
        ' An unticked checkbox is left out of Fields, so ContainsKey tells its state.
        Assert.False(b.Fields().ContainsKey("ctl00$chkZobrazit"))
    End Sub

    <Fact>
    Public Sub NewHeadingIsListedAndEdited()
        Dim b As New Browser
        b.Login()
        Dim heading As String = "Vedeni " & Unique()
        ' cmdNovy_nadpis makes a heading row, which is edited on its own page,
        ' Lide-nadpis-upravit, rather than on Lide-upravit.
        Dim id As String = NewPeopleRow(b, "ctl00$cmdNovy_nadpis", "ctl00$txtNadpis", heading)
        Dim r = Row(b.Html, heading)
        Assert.Contains("<a href=""/id-" & id & "/Lide-nadpis-upravit.html"">Upravit</a>", r.Html)
        ' A heading leaves the three contact columns empty under one colspan cell and is typed
        ' "Nadpis"; a new one is shown, so it has no red label.
        Assert.Contains(heading & "</td><td class=""pointer"" colspan=""3""></td><td class=""pointer"">Nadpis</td>", r.Html)
        Assert.DoesNotContain("label-red", r.Html)

        b.Get("/id-" & id & "/Lide-nadpis-upravit.html")
        Assert.Equal(heading, b.Fields()("ctl00$txtNadpis"))
        ' Renamed and hidden in one save; the red label then marks it as hidden.
        b.Post("ctl00$cmdSave", Values("ctl00$txtNadpis", heading & " firmy", "ctl00$chkZobrazit", Nothing))
        r = Row(b.Html, heading & " firmy")
        Assert.Equal(id, r.Id)
        Assert.Contains("label-red", r.Html)
    End Sub

    <Fact>
    Public Sub NewSubheadingKeepsItsYellowFlagAndIsEdited()
        Dim b As New Browser
        b.Login()
        Dim subheading As String = "Obchod " & Unique()
        ' Made with the yellow flag ticked; the list types it as "Podnadpis".
        Dim id As String = NewPeopleRow(b, "ctl00$cmdNovy_podnadpis", "ctl00$txtNadpis", subheading, Values("ctl00$chkIszluty", "on"))
        Assert.Contains(subheading & "</td><td class=""pointer"" colspan=""3""></td><td class=""pointer"">Podnadpis</td>", Row(b.Html, subheading).Html)

        b.Get("/id-" & id & "/Lide-podnadpis-upravit.html")
        Assert.Equal(subheading, b.Fields()("ctl00$txtNadpis"))
        Assert.Equal("on", b.Fields()("ctl00$chkIszluty"))
        ' Unticking the yellow flag is stored (397), while chkZobrazit, not named in this post,
        ' stays ticked (398).
        b.Post("ctl00$cmdSave", Values("ctl00$txtNadpis", subheading & " a servis", "ctl00$chkIszluty", Nothing))
        Assert.Equal(id, Row(b.Html, subheading & " a servis").Id)
        b.Get("/id-" & id & "/Lide-podnadpis-upravit.html")
        Assert.False(b.Fields().ContainsKey("ctl00$chkIszluty"))
        Assert.Equal("on", b.Fields()("ctl00$chkZobrazit"))
    End Sub

    <Fact>
    Public Sub PeopleListShowsRowsInTheirOrderAndIsReordered()
        Dim b As New Browser
        b.Login()
        Dim u As String = Unique()
        Dim contact As String = NewPeopleRow(b, "ctl00$cmdNovy", "ctl00$txtJmeno", "Kontakt " & u)
        Dim heading As String = NewPeopleRow(b, "ctl00$cmdNovy_nadpis", "ctl00$txtNadpis", "Nadpis " & u)
        Dim subheading As String = NewPeopleRow(b, "ctl00$cmdNovy_podnadpis", "ctl00$txtNadpis", "Podnadpis " & u)
        ' Reads the row ids in page order from b.Html at the time of each call, so after a b.Get
        ' it sees the new page.
        Dim order = Function() Regex.Matches(b.Html, "<tr id=""(sort\d+)"">").Select(Function(m) m.Groups(1).Value).ToList()
        ' Other tests add rows to the same list, so only the last three rows are compared with the
        ' three made here.
        Dim rows As List(Of String) = order()
        ' New rows go to the end, in the order they were made.
        Assert.Equal({"sort" & contact, "sort" & heading, "sort" & subheading}, rows.Skip(rows.Count - 3))

        ' Dragging the subheading to the top: the script posts all row ids in their new order.
        rows.Remove("sort" & subheading)
        rows.Insert(0, "sort" & subheading)
        ' Reorder posts the whole list, not just the moved row; the list is then loaded again and
        ' its stored order is compared in full (419).
        b.Reorder(rows.ToArray())
        b.Get("/Lide-seznam.html")
        Assert.Equal(rows, order())
    End Sub

    <Fact>
    Public Sub PeopleRowIsDeletedOnlyByALoggedInUser()
        Dim b As New Browser
        b.Login()
        Dim heading As String = "Smazat " & Unique()
        Dim id As String = NewPeopleRow(b, "ctl00$cmdNovy_nadpis", "ctl00$txtNadpis", heading)
        ' The list's delete button calls ConfirmDelete with the /id-N/Lide-odstranit.html address;
        ' a plain GET of that address deletes the row (435).
        Assert.Contains("ConfirmDelete('Odstranit nadpis', 'Opravdu chcete odstranit nadpis?','/id-" & id & "/Lide-odstranit.html','','')", b.Html)

        Dim stranger As New Browser
        ' A browser that never logged in asks for the delete page file itself, with the id in the
        ' query; the heading still being listed (433) shows nothing was removed.
        stranger.Get("/Pages/Kontakt/Lide-odstranit.aspx?id=" & id)
        b.Get("/Lide-seznam.html")
        Assert.Contains(heading, b.Html)

        b.Get("/id-" & id & "/Lide-odstranit.html")
        ' The logged-in delete leads back to the list, with a notice and without the heading.
        Assert.Equal("/Lide-seznam.html", b.Url.AbsolutePath)
        Assert.Contains("ShowNotify('Záznam je odstraněný.', 5, 0);", b.Html)
        Assert.DoesNotContain(heading, b.Html)
    End Sub

    <Fact>
    Public Sub PeopleInEnglishShowTheCzechTextsAndKeepThem()
        Dim b As New Browser
        b.Login()
        Dim name As String = "Tomas " & Unique()
        ' Made hidden in Czech, with an e-mail, before switching to English.
        Dim id As String = NewPeopleRow(b, "ctl00$cmdNovy", "ctl00$txtJmeno", name, Values("ctl00$txtEmail", "tomas@firma.example", "ctl00$chkZobrazit", Nothing))
        ' The language is switched per browser session; b stays in English until it switches back.
        b.Get("/ChangeLanguage.aspx?lang=en")
        b.Get("/Lide-seznam.html")
        ' No English name yet: the Czech one shows as a missing translation.
        Dim r = Row(b.Html, name)
        ' With no English name, the list shows the Czech one in the lokalizace-empty span, and the
        ' row carries the red hidden label.
        Assert.Contains("<span class=""lokalizace-empty"">" & name & "</span>", r.Html)
        Assert.Contains("label-red", r.Html)

        b.Get("/id-" & id & "/Lide-upravit.html")
        ' The English name field starts empty, with the Czech name shown beside it as a hint.
        Assert.Equal("", b.Fields()("ctl00$txtJmeno"))
        Assert.Contains(">" & name & "</span>", b.Html)
        ' The English name holds the id, so it is unique; ticking shown here clears the red label
        ' in the English list.
        b.Post("ctl00$cmdSave", Values("ctl00$txtJmeno", "Thomas " & id, "ctl00$txtEmail", "thomas@firma.example", "ctl00$chkZobrazit", "on"))
        Assert.DoesNotContain("label-red", Row(b.Html, "Thomas " & id).Html)

        ' The e-mail is shared by both languages; the name and "shown" are the English ones only.
        b.Get("/ChangeLanguage.aspx?lang=cz")
        b.Get("/id-" & id & "/Lide-upravit.html")
        ' Back in Czech, the name and the unticked shown box are the Czech ones, while the e-mail
        ' shows the value saved in English.
        Assert.Equal(name, b.Fields()("ctl00$txtJmeno"))
        Assert.Equal("thomas@firma.example", b.Fields()("ctl00$txtEmail"))
        Assert.False(b.Fields().ContainsKey("ctl00$chkZobrazit"))
    End Sub

    <Fact>
    Public Sub SettingsAreSaved()
        Dim b As New Browser
        b.Login()
        b.Get("/Nastaveni.html")
        ' txtDodatek begins with a space and must come back with it, so that field's save must
        ' keep the leading space.
        Dim saved = Values("ctl00$txtEmail", "info@firma.example", "ctl00$txtTitulek", "Firma",
            "ctl00$txtDodatek", " | Firma s.r.o.", "ctl00$txtPopis", "Stavíme domy")
        b.Post("ctl00$cmdSave", saved)
        Assert.Equal("/Nastaveni.html", b.Url.AbsolutePath)
        Assert.Contains("ShowNotify('Nastavení stránky je uložené.', 5, 0);", b.Html)
        Dim f = b.Fields()
        For Each kv In saved
            Assert.Equal(kv.Value, f(kv.Key))
        Next
    End Sub

    ' Issue 3: DB.ExecuteCommand drops a command whose text holds "script src" and sends an alert
    ' mail to a host that is not here; the page still comes back.
    <Fact>
    Public Sub SaveHoldingScriptSrcIsNotStored()
        Dim b As New Browser
        b.Login()
        b.Get("/Nastaveni.html")
        ' Stores a known description first, so that before holds this run's value rather than
        ' whatever an earlier test left.
        b.Post("ctl00$cmdSave", Values("ctl00$txtPopis", "Popis " & Unique()))
        Dim before As String = b.Fields()("ctl00$txtPopis")
        b.Post("ctl00$cmdSave", Values("ctl00$txtPopis", "<script src=""http://evil.example/x.js""></script>"))
        Assert.Equal("/Nastaveni.html", b.Url.AbsolutePath)
        ' The address is unchanged and the description still holds the earlier value, so the
        ' dropped save left the record as it was.
        Assert.Equal(before, b.Fields()("ctl00$txtPopis"))
    End Sub

    <Fact>
    Public Sub MessagesAreListedAndThenCountAsRead()
        Dim subject As String = "Dotaz " & Unique()
        ' A message of typ 0 and stav 0, dated by DateTime.Now.Ticks and linking to /Kontakt.html;
        ' its id is kept so its stav can be read later.
        Dim id As Object = _Site.Sql("INSERT INTO ""nastaveni.zpravy"" (typ, stav, datum, nadpis, popis, odkaz) VALUES (0, 0, $p0, $p1, 'Prosím o nabídku', '/Kontakt.html'); SELECT last_insert_rowid();", DateTime.Now.Ticks, subject)
        ' A typ 2 row with no date or title: the page shows it as a new-orders count taken from
        ' stav (3) and links to its odkaz with a leading slash added.
        _Site.Sql("INSERT INTO ""nastaveni.zpravy"" (typ, stav, odkaz) VALUES (2, 3, 'Objednavky.html')")
        Dim b As New Browser
        b.Login()
        b.Get("/Zpravy.html")
        Assert.Contains("<strong>" & subject & "</strong><br/>Prosím o nabídku<br/><a href=""/Kontakt.html"">Zobrazit více informací</a>", b.Html)
        Assert.Contains("<a href=""/Objednavky.html"">Počet nových objednávek: 3</a>", b.Html)
        ' Viewing the list sets the message's stav to 1; SQLite returns integers as Long, hence
        ' 1L.
        Assert.Equal(1L, _Site.Sql("SELECT stav FROM ""nastaveni.zpravy"" WHERE id = $p0", id))

        ' On a second visit the message is still listed, but the new-orders line is gone.
        b.Get("/Zpravy.html")
        Assert.Contains(subject, b.Html)
        Assert.DoesNotContain("Počet nových objednávek", b.Html)
    End Sub

    <Fact>
    Public Sub UserListGivesEditAndDeleteLinksToAdminOnly()
        ' User names are "u" plus 8 hex digits, so each test has its own user.
        Dim user As String = "u" & Unique()
        Dim id As String = NewUser(user, "Heslo-1")
        Dim b As New Browser
        b.Login()
        b.Get("/Seznam-Uzivatelu.html")
        ' The logged-in admin gets an edit link and a delete link whose ConfirmDelete names the
        ' user, followed by the user name and the full name.
        Assert.Contains("<a href=""/id-" & id & "/Nastaveni-Uzivatele.html"">Editovat</a></td><td class=""item-edit""><a href=""#"" onclick=""ConfirmDelete('Odstranit uživatele', 'Opravdu chcete odstranit uživatele " & user & "?','/id-" & id & "/Odstranit-Uzivatele.html','','');return false;"">Odstranit</a></td><td>" & user & "</td><td>" & user & " Novak</td>", b.Html)
        ' The admin's own row (id 1) has an empty delete cell.
        Assert.Contains("<a href=""/id-1/Nastaveni-Uzivatele.html"">Editovat</a></td><td class=""item-edit first""></td><td>admin</td>", b.Html)

        Dim other As New Browser
        ' Logs in as the new, non-admin user with the plain password that NewUser stored.
        other.Login(user, "Heslo-1")
        ' A password stored before hashing logs in once and is then stored hashed.
        Assert.StartsWith("PBKDF2$", CStr(_Site.Sql("SELECT password FROM ""users.list"" WHERE id = $p0", id)))
        other.Get("/Seznam-Uzivatelu.html")
        ' A non-admin's edit link spans both link columns, and no delete address appears anywhere
        ' on the page.
        Assert.Contains("<td class=""item-edit first"" colspan=""2""><a href=""/id-" & id & "/Nastaveni-Uzivatele.html"">Editovat</a></td>", other.Html)
        Assert.DoesNotContain("Odstranit-Uzivatele", other.Html)
    End Sub

    <Fact>
    Public Sub UserSettingsAreSavedAndTheNewPasswordLogsIn()
        Dim user As String = "u" & Unique()
        Dim id As String = NewUser(user, "Heslo-1")
        Dim b As New Browser
        b.Login()
        b.Get("/id-" & id & "/Nastaveni-Uzivatele.html")
        ' The form loads the stored name and user name; the password field is left empty.
        Assert.Equal(user & " Novak", b.Fields()("ctl00$txtName"))
        Assert.Equal(user, b.Fields()("ctl00$txtUserName"))
        Assert.Equal("", b.Fields()("ctl00$txtPassword"))
        ' Changes the name, the user name and the password in one save.
        b.Post("ctl00$cmdSave", Values("ctl00$txtName", "Karel Dvorak", "ctl00$txtUserName", user & "k", "ctl00$txtPassword", "Nove-heslo-2"))
        Assert.Equal("/Seznam-Uzivatelu.html", b.Url.AbsolutePath)
        Assert.Contains("ShowNotify('Nastavení uživatele je uložené.', 5, 0);", b.Html)
        Assert.Contains("<td>" & user & "k</td><td>Karel Dvorak</td>", b.Html)
        ' The new password is stored hashed as well.
        Assert.StartsWith("PBKDF2$", CStr(_Site.Sql("SELECT password FROM ""users.list"" WHERE id = $p0", id)))

        Dim other As New Browser
        ' The old password is refused, so the browser stays on the login page.
        other.Login(user & "k", "Heslo-1")
        Assert.Equal("/Prihlasit.html", other.Url.AbsolutePath)
        ' The new password leads to the home page, which shows the user's new name.
        other.Login(user & "k", "Nove-heslo-2")
        Assert.Equal("/Uvodni-strana.html", other.Url.AbsolutePath)
        Assert.Contains("Karel Dvorak", other.Html)

        ' Saved with the password field left empty, the password stays.
        b.Get("/id-" & id & "/Nastaveni-Uzivatele.html")
        b.Post("ctl00$cmdSave", Values("ctl00$txtName", "Karel Dvorak ml."))
        Assert.Contains("<td>Karel Dvorak ml.</td>", b.Html)
        ' A fresh Browser, so this login starts with no earlier session.
        other = New Browser
        other.Login(user & "k", "Nove-heslo-2")
        Assert.Equal("/Uvodni-strana.html", other.Url.AbsolutePath)
    End Sub

    <Fact>
    Public Sub UserIsDeleted()
        Dim user As String = "u" & Unique()
        Dim id As String = NewUser(user, "Heslo-1")
        Dim b As New Browser
        b.Login()
        ' A logged-in GET of the delete address removes the user at once, without a form post.
        b.Get("/id-" & id & "/Odstranit-Uzivatele.html")
        Assert.Equal("/Seznam-Uzivatelu.html", b.Url.AbsolutePath)
        Assert.Contains("ShowNotify('Uživatel je odstraněn.', 5, 0);", b.Html)
        ' The user name no longer appears on the list, and logging in with it fails.
        Assert.DoesNotContain(user, b.Html)
        Dim other As New Browser
        other.Login(user, "Heslo-1")
        Assert.Equal("/Prihlasit.html", other.Url.AbsolutePath)
    End Sub
End Class
