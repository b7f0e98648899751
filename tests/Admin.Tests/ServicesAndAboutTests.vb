Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

' Issue 7: Služby and O nás: the list pages' texts and SEO, articles (new, edit, shown), Služby's
' background photo, O nás' three photos with their positions, delete, reorder.
<Collection("Site")>
Public Class ServicesAndAboutTests
    Private ReadOnly _Site As SiteFixture

    Public Sub New(site As SiteFixture)
        _Site = site
    End Sub

    Private Shared Function LoggedIn() As Browser
        Dim b As New Browser
        b.Login()
        Return b
    End Function

    ' A unique heading, so that a test finds its own rows among those of other tests.
    Private Shared Function Unique(text As String) As String
        Return text & " " & Guid.NewGuid().ToString("N").Substring(0, 6)
    End Function

    ' The list row (<tr id="sort{id}">...</tr>) that shows the heading; O nás writes it
    ' HTML-encoded (Mono writes the letters 160 to 255 as numeric entities).
    Private Shared Function Row(html As String, heading As String) As Match
        ' HtmlEncode runs first, then each character from 160 to 255 becomes a numeric entity. For
        ' example, "Zobrazená" becomes "Zobrazen&#225;". "ž" is code 382, so it stays a letter.
        Dim encoded As String = String.Concat(Net.WebUtility.HtmlEncode(heading).Select(Function(ch) If(AscW(ch) >= 160 AndAlso AscW(ch) < 256, "&#" & AscW(ch) & ";", CStr(ch))))
        ' Group 1 is the row's id. The tempered part (?:(?!</tr>).)*? stops the search from
        ' crossing a row's end, so a heading found in a later row is never paired with an earlier
        ' row's id. Either the raw or the encoded heading counts as a hit. When nothing matches,
        ' the result is a failed Match, not an exception.
        Return Regex.Match(html, "<tr id=""sort(\d+)"">((?:(?!</tr>).)*?(?:" & Regex.Escape(heading) & "|" & Regex.Escape(encoded) & ").*?)</tr>", RegexOptions.Singleline)
    End Function

    Private Shared Function RowId(html As String, heading As String) As String
        Dim m As Match = Row(html, heading)
        ' A missing row fails the test here with the heading in the message, instead of the test
        ' going on with an empty id.
        Assert.True(m.Success, "no row " & heading)
        Return m.Groups(1).Value
    End Function

    ' Clicks "Nový článek" on the section's list and saves the article; returns its id.
    Private Shared Function NewArticle(b As Browser, section As String, heading As String, Optional shown As Boolean = True) As String
        ' Post sends the fields of the page last loaded, so the list must be fetched before its
        ' "new" button is posted.
        b.Get("/" & section & "-seznam.html")
        b.Post("ctl00$cmdNovy")
        Assert.Equal("/" & section & "-upravit.html", b.Url.AbsolutePath)
        Assert.Contains("nový článek", b.Html)
        ' Nothing removes chkZobrazit from the posted fields, just as a browser sends no unticked
        ' box.
        b.Post("ctl00$cmdSave", New Dictionary(Of String, String) From {
            {"ctl00$txtNadpis", heading}, {"ctl00$txtPopis", "<p>Text " & heading & "</p>"},
            {"ctl00$chkZobrazit", If(shown, "on", Nothing)}})
        ' Saving redirects back to the list, which is where RowId looks for the new row.
        Assert.Equal("/" & section & "-seznam.html", b.Url.AbsolutePath)
        Return RowId(b.Html, heading)
    End Function

    ' DirectoryDelete leaves files made less than a second ago; a user deletes a photo later
    ' than that. Mono takes a file's creation time as the earliest of its times.
    Private Shared Sub UploadedEarlier(folder As String)
        ' Every file, in subfolders too, is dated a minute back, so the delete treats it as old
        ' without the test sleeping.
        For Each f In Directory.GetFiles(folder, "*", SearchOption.AllDirectories)
            File.SetLastWriteTime(f, Date.Now.AddMinutes(-1))
        Next
    End Sub

    Private Shared Function Photos(html As String) As String()
        ' Only img sources containing "/Foto/" count, in page order, as the absolute addresses the
        ' page writes.
        Return Regex.Matches(html, "<img src=""([^""]*/Foto/[^""]*)""").Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    <Fact>
    Public Sub ListPagesSaveTextsAndSeo()
        Dim b As Browser = LoggedIn()
        For Each section In {"Sluzby", "Onas"}
            b.Get("/" & section & "-seznam.html")
            ' Both sections share the same field names. The apostrophe in the text checks that
            ' quoting survives a save and reload.
            b.Post("ctl00$cmdSave", New Dictionary(Of String, String) From {
                {"ctl00$txtNadpis", "Nadpis " & section}, {"ctl00$txtText", "Text 'stránky'"},
                {"ctl00$txtHorniMenuText", "Menu " & section}, {"ctl00$txtTitle", "Titulek " & section},
                {"ctl00$txtLink", "Stránka " & section}, {"ctl00$txtDescription", "Popis " & section}})
            Assert.Equal("/" & section & "-seznam.html", b.Url.AbsolutePath)
            Assert.Contains("ShowNotify('Nastavení stránky je uložené.', 5, 0);", b.Html)
            ' Reloading shows that the save notice appears only once.
            b.Get("/" & section & "-seznam.html")
            Assert.DoesNotContain("ShowNotify(", b.Html)
            Dim f = b.Fields()
            Assert.Equal("Nadpis " & section, f("ctl00$txtNadpis"))
            Assert.Equal("Text 'stránky'", f("ctl00$txtText"))
            Assert.Equal("Menu " & section, f("ctl00$txtHorniMenuText"))
            Assert.Equal("Titulek " & section, f("ctl00$txtTitle"))
            ' The typed link comes back as an address: diacritics dropped and the space turned
            ' into a hyphen.
            Assert.Equal("Stranka-" & section, f("ctl00$txtLink"))
            Assert.Equal("Popis " & section, f("ctl00$txtDescription"))
        Next
    End Sub

    <Fact>
    Public Sub NewArticlesAreListedAndHiddenOneMarked()
        Dim b As Browser = LoggedIn()
        Dim shown As String = Unique("Zobrazená služba"), hidden As String = Unique("Skrytá služba")
        NewArticle(b, "Sluzby", shown)
        NewArticle(b, "Sluzby", hidden, shown:=False)
        Assert.DoesNotContain("label-red", Row(b.Html, shown).Value)
        ' A hidden article's heading follows a red label span in its row.
        Assert.Contains("<span class=""label label-red""> </span>&nbsp;" & hidden, Row(b.Html, hidden).Value)
        ' The empty-list marker is absent once the list has rows.
        Assert.DoesNotContain("noitem", b.Html)
    End Sub

    <Fact>
    Public Sub ArticleIsEdited()
        Dim b As Browser = LoggedIn()
        Dim heading As String = Unique("Služba")
        Dim id As String = NewArticle(b, "Sluzby", heading)
        ' The list links each article to its edit address /id-{id}/Sluzby-upravit.html.
        Assert.Contains("<a href=""/id-" & id & "/Sluzby-upravit.html"">Upravit</a>", b.Html)
        b.Get("/id-" & id & "/Sluzby-upravit.html")
        ' Only the page text from the first "breadcrumb" on is searched, so the heading must
        ' appear in the breadcrumb or after it.
        Assert.Contains(heading, b.Html.Substring(b.Html.IndexOf("breadcrumb")))
        Dim f = b.Fields()
        Assert.Equal(heading, f("ctl00$txtNadpis"))
        Assert.Equal("<p>Text " & heading & "</p>", f("ctl00$txtPopis"))
        ' Fields reports a ticked box that has no value attribute as "on".
        Assert.Equal("on", f("ctl00$chkZobrazit"))
        ' An apostrophe is stored as it is; unticked "shown" marks the article in the list.
        b.Post("ctl00$cmdSave", New Dictionary(Of String, String) From {
            {"ctl00$txtNadpis", heading & " O'Neill"}, {"ctl00$txtPopis", "<p>Nový</p>"}, {"ctl00$chkZobrazit", Nothing}})
        Assert.Contains("label-red", Row(b.Html, heading & " O'Neill").Value)
        b.Get("/id-" & id & "/Sluzby-upravit.html")
        f = b.Fields()
        Assert.Equal(heading & " O'Neill", f("ctl00$txtNadpis"))
        Assert.Equal("<p>Nový</p>", f("ctl00$txtPopis"))
        ' An unticked box is left out of Fields entirely.
        Assert.False(f.ContainsKey("ctl00$chkZobrazit"))
        ' Back leaves without saving.
        b.Post("ctl00$cmdStorno", New Dictionary(Of String, String) From {{"ctl00$txtNadpis", "Neuloženo"}})
        Assert.Equal("/Sluzby-seznam.html", b.Url.AbsolutePath)
        ' The list still shows the saved heading, not "Neuloženo".
        Assert.True(Row(b.Html, heading & " O'Neill").Success)
    End Sub

    <Fact>
    Public Sub BackgroundPhotoUploadedShownAndDeleted()
        Dim b As Browser = LoggedIn()
        Dim heading As String = Unique("Služba s fotkou")
        ' Choosing a photo on a new article saves the article first.
        b.Get("/Sluzby-upravit.html")
        ' An empty button name posts the form as a script would. The file under the cmdFoto1 field
        ' name is the upload.
        b.Post("", New Dictionary(Of String, String) From {{"ctl00$txtNadpis", heading}},
               {("ctl00$cmdFoto1", "Pozadi leto.png", Pictures.Png(400, 300))})
        ' The id comes from the redirect to /id-{id}/Sluzby-upravit.html. An empty id means that
        ' redirect did not happen.
        Dim id As String = Regex.Match(b.Url.AbsolutePath, "^/id-(\d+)/Sluzby-upravit\.html$").Groups(1).Value
        Assert.NotEqual("", id)
        Assert.Equal(heading, b.Fields()("ctl00$txtNadpis"))
        ' The page shows only the Nahled2 size. The file name's space becomes a hyphen, and v1 is
        ' the first version folder.
        Assert.Equal({"http://localhost:17330/Foto/Sluzby/" & id & "/Pozadi/v1/Nahled2/Pozadi-leto.png"}, Photos(b.Html))
        Dim folder As String = Path.Combine(_Site.FotoPath, "Sluzby", id, "Pozadi", "v1")
        For Each size In {"Nahled1", "Nahled2", "Nahled3"}
            Assert.True(File.Exists(Path.Combine(folder, size, "Pozadi-leto.png")), size)
        Next
        ' Once a photo exists, the upload button for it is gone.
        Assert.DoesNotContain("name=""ctl00$cmdFoto1""", b.Html)
        Dim served As New Browser
        ' This Browser has no login. Send throws unless the final status is 200, so this checks
        ' that the photo is served without a session.
        served.Get(Photos(b.Html)(0))

        UploadedEarlier(folder)
        ' The delete runs as a postback through __EVENTTARGET. It removes the whole Pozadi folder,
        ' not just v1.
        b.Post("", New Dictionary(Of String, String) From {{"__EVENTTARGET", "ctl00$cmdFoto1Delete"}})
        Assert.Empty(Photos(b.Html))
        Assert.False(Directory.Exists(Path.Combine(_Site.FotoPath, "Sluzby", id, "Pozadi")))
        Assert.DoesNotContain("cmdFoto1Delete", b.Html)

        ' A new photo gets a new version folder, so browsers do not show the old one.
        b.Post("", Nothing, {("ctl00$cmdFoto1", "druha.png", Pictures.Png(300, 200))})
        Assert.Equal({"http://localhost:17330/Foto/Sluzby/" & id & "/Pozadi/v2/Nahled2/druha.png"}, Photos(b.Html))
    End Sub

    <Fact>
    Public Sub AboutArticleKeepsThreePhotosWithTheirPositions()
        Dim b As Browser = LoggedIn()
        Dim heading As String = Unique("O firmě")
        b.Get("/Onas-seznam.html")
        b.Post("ctl00$cmdNovy")
        Assert.Matches("<h1>O nás<small>\s*nový článek</small></h1>", b.Html)
        ' The three dropdowns get 3, 5 and 8. They go with the first upload, which also saves the
        ' new article.
        Dim positions As New Dictionary(Of String, String) From {
            {"ctl00$txtNadpis", heading}, {"ctl00$txtPopis", "<p>Historie</p>"},
            {"ctl00$ddFoto_umisteni1", "3"}, {"ctl00$ddFoto_umisteni2", "5"}, {"ctl00$ddFoto_umisteni3", "8"}}
        b.Post("", positions, {("ctl00$cmdFoto1", "jedna.png", Pictures.Png(300, 200))})
        Dim id As String = Regex.Match(b.Url.AbsolutePath, "^/id-(\d+)/Onas-upravit\.html$").Groups(1).Value
        Assert.NotEqual("", id)
        Assert.Matches("<h1>O nás<small>\s*upravit</small></h1>", b.Html)
        b.Post("", Nothing, {("ctl00$cmdFoto2", "dva.png", Pictures.Png(300, 200))})
        b.Post("", Nothing, {("ctl00$cmdFoto3", "tri.png", Pictures.Png(300, 200))})
        ' O nás stores each photo under its slot folder 01, 02 or 03, each with its own version
        ' folder.
        Dim root As String = "http://localhost:17330/Foto/O-nas/" & id
        Assert.Equal({root & "/01/v1/Nahled2/jedna.png", root & "/02/v1/Nahled2/dva.png", root & "/03/v1/Nahled2/tri.png"}, Photos(b.Html))
        Dim f = b.Fields()
        Assert.Equal("3", f("ctl00$ddFoto_umisteni1"))
        Assert.Equal("5", f("ctl00$ddFoto_umisteni2"))
        Assert.Equal("8", f("ctl00$ddFoto_umisteni3"))
        Assert.Equal("<p>Historie</p>", f("ctl00$txtPopis"))

        ' Deleting the second photo leaves the others and every position.
        UploadedEarlier(Path.Combine(_Site.FotoPath, "O-nas", id))
        b.Post("", New Dictionary(Of String, String) From {{"__EVENTTARGET", "ctl00$cmdFoto2Delete"}})
        Assert.Equal({root & "/01/v1/Nahled2/jedna.png", root & "/03/v1/Nahled2/tri.png"}, Photos(b.Html))
        Assert.False(Directory.Exists(Path.Combine(_Site.FotoPath, "O-nas", id, "02")))
        ' With slot 2 emptied, its upload button returns.
        Assert.Contains("name=""ctl00$cmdFoto2""", b.Html)
        ' The second photo's position survives the deletion of that photo.
        Assert.Equal("5", b.Fields()("ctl00$ddFoto_umisteni2"))

        ' Setting position 1 to 0 and saving returns to the list under the same id. The reload
        ' then shows that 0 was stored.
        b.Post("ctl00$cmdSave", New Dictionary(Of String, String) From {{"ctl00$ddFoto_umisteni1", "0"}})
        Assert.Equal(id, RowId(b.Html, heading))
        b.Get("/id-" & id & "/Onas-upravit.html")
        Assert.Equal("0", b.Fields()("ctl00$ddFoto_umisteni1"))
    End Sub

    <Fact>
    Public Sub ArticlesDeletedAfterConfirmation()
        Dim b As Browser = LoggedIn()
        For Each section In {"Sluzby", "Onas"}
            Dim heading As String = Unique("Ke smazání")
            Dim id As String = NewArticle(b, section, heading)
            Dim address As String = "/id-" & id & "/" & section & "-odstranit.html"
            ' The row's delete link opens a confirmation that carries the delete address.
            Assert.Contains("ConfirmDelete('Odstranit článek', 'Opravdu chcete odstranit článek?','" & address & "','','')", Row(b.Html, heading).Value)
            If section = "Onas" Then
                b.Get("/id-" & id & "/Onas-upravit.html")
                ' Only O nás gets a photo here, so the check at the end can see its folder removed
                ' with the article.
                b.Post("", Nothing, {("ctl00$cmdFoto1", "foto.png", Pictures.Png(300, 200))})
                UploadedEarlier(Path.Combine(_Site.FotoPath, "O-nas", id))
            End If

            ' Without a login the delete page deletes nothing.
            Dim stranger As New Browser
            stranger.Get(address)
            ' Without a login, the delete address redirects to the login page.
            Assert.Equal("/Prihlasit.html", stranger.Url.AbsolutePath)
            ' The page behind the address is also called directly. Send throws on any status other
            ' than 200, and the next lines check that the row survived.
            stranger.Get("/Pages/" & If(section = "Onas", "O-nas", section) & "/Odstranit.aspx?id=" & id)
            b.Get("/" & section & "-seznam.html")
            Assert.True(Row(b.Html, heading).Success)

            ' With a login, the same address deletes the article and returns to the list with a
            ' notice.
            b.Get(address)
            Assert.Equal("/" & section & "-seznam.html", b.Url.AbsolutePath)
            Assert.Contains("ShowNotify('Článek je odstraněný.', 5, 0);", b.Html)
            Assert.False(Row(b.Html, heading).Success)
            ' O nás deletes the article's photos with it.
            If section = "Onas" Then Assert.False(Directory.Exists(Path.Combine(_Site.FotoPath, "O-nas", id)))
        Next
    End Sub

    <Fact>
    Public Sub ArticlesReorderedByDragging()
        Dim b As Browser = LoggedIn()
        For Each section In {"Sluzby", "Onas"}
            Dim a As String = Unique("A"), c As String = Unique("C"), d As String = Unique("D")
            ' The articles are made in the order A, C, D. Their ids are then passed to Reorder as
            ' D, A, C.
            Dim ids As String() = {NewArticle(b, section, a), NewArticle(b, section, c), NewArticle(b, section, d)}
            ' The list page registers the drag-sorting script.
            Assert.Contains("SortTable();", b.Html)
            ' The dragged order: D, A, C.
            b.Reorder("sort" & ids(2), "sort" & ids(0), "sort" & ids(1))
            ' The reply to the sort postback carries the call that hides the progress popup.
            Assert.Contains("HidePopInfo();", b.Html)
            b.Get("/" & section & "-seznam.html")
            ' The match positions in the reloaded page give the displayed order. D must come
            ' before A, and A before C.
            Dim order = {Row(b.Html, d).Index, Row(b.Html, a).Index, Row(b.Html, c).Index}
            Assert.True(order(0) < order(1) AndAlso order(1) < order(2), section)
        Next
    End Sub

    <Fact>
    Public Sub EnglishArticleTextsAreKeptApartFromCzech()
        Dim b As Browser = LoggedIn()
        Dim heading As String = Unique("Česká služba")
        Dim id As String = NewArticle(b, "Sluzby", heading)
        ' Finally switches this session back to Czech even if an assertion inside fails.
        Try
            b.Get("/ChangeLanguage.aspx?lang=en")
            b.Get("/Sluzby-seznam.html")
            ' No English heading yet: the Czech one stands in, marked; not shown in English.
            Assert.Contains("<span class=""label label-red""> </span>&nbsp;<span class=""lokalizace-empty"">" & heading & "</span>", Row(b.Html, heading).Value)
            b.Get("/id-" & id & "/Sluzby-upravit.html")
            ' The English heading is empty, and the Czech one is shown beside it in a span.
            Assert.Equal("", b.Fields()("ctl00$txtNadpis"))
            Assert.Contains(">" & heading & "</span>", b.Html)
            b.Post("ctl00$cmdSave", New Dictionary(Of String, String) From {
                {"ctl00$txtNadpis", "English service"}, {"ctl00$txtPopis", "<p>English</p>"}, {"ctl00$chkZobrazit", "on"}})
            Assert.DoesNotContain("label-red", Row(b.Html, "English service").Value)
        Finally
            b.Get("/ChangeLanguage.aspx?lang=cz")
        End Try
        ' The Czech heading and text are unchanged by the English save.
        b.Get("/id-" & id & "/Sluzby-upravit.html")
        Assert.Equal(heading, b.Fields()("ctl00$txtNadpis"))
        Assert.Equal("<p>Text " & heading & "</p>", b.Fields()("ctl00$txtPopis"))
    End Sub
End Class
