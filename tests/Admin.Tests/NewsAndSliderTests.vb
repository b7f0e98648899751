Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

' Issue 5: the home page slider (Úvodní strana, Slider) and the news (Aktuality).
<Collection("Site")>
Public Class NewsAndSliderTests
    ''' <summary>
    ''' The collection's shared fixture; FotoPath is where the site writes uploads.
    ''' </summary>
    Private ReadOnly _Site As SiteFixture

    Public Sub New(site As SiteFixture)
        _Site = site
    End Sub

    ''' <summary>
    ''' A PNG file starts with an 8-byte signature, then the first chunk's 4-byte length and its
    ''' 4-byte type, IHDR, whose data opens with the width as a big-endian 32-bit number in bytes 16
    ''' to 19; for example, 00 00 01 90 gives 1·256 + 144 = 400. IO.File is written out because the
    ''' parameter named file hides File in Visual Basic, which ignores case.
    ''' </summary>
    Private Shared Function PngWidth(file As String) As Integer
        Dim bytes As Byte() = IO.File.ReadAllBytes(file)
        Return (CInt(bytes(16)) << 24) Or (CInt(bytes(17)) << 16) Or (CInt(bytes(18)) << 8) Or bytes(19)
    End Function

    ''' <summary>
    ''' One file entry (form field, file name, bytes of a generated w × h PNG), in the shape Post
    ''' takes.
    ''' </summary>
    Private Shared Function Upload(field As String, name As String, w As Integer, h As Integer) As (String, String, Byte())()
        Return {(field, name, Pictures.Png(w, h))}
    End Function

    ''' <summary>
    ''' Saves a new slide from the blank edit page and returns the id of its list row; shown:=False
    ''' posts chkZobrazit as Nothing, which leaves the box out of the post as for an unticked
    ''' checkbox.
    ''' </summary>
    Private Function NewSlide(b As Browser, heading As String, Optional textTop As String = "0", Optional shown As Boolean = True) As Integer
        b.Get("/Uvodni-strana-slider-upravit.html")
        b.Post("ctl00$cmdSave", Values("ctl00$txtNadpis", heading, "ctl00$ddIstexttop", textTop, "ctl00$chkZobrazit", If(shown, "on", Nothing)))
        Return RowId(b.Html, heading)
    End Function

    ''' <summary>
    ''' Saves a news item from the blank edit page with fixed text and a yyyy-MM-dd date, then reads
    ''' its id from the list row with that heading.
    ''' </summary>
    Private Function NewNews(b As Browser, heading As String, Optional datum As String = "2026-03-15") As Integer
        b.Get("/Aktuality-upravit.html")
        b.Post("ctl00$cmdSave", Values("ctl00$txtNadpis", heading, "ctl00$txtPopis", "<p>Text</p>", "ctl00$ddDatum", datum))
        Return RowId(b.Html, heading)
    End Function

    ''' <summary>
    ''' Slides keep their files under Uvodni-strana/Slider/&lt;id&gt;, and news items under
    ''' Aktuality/&lt;id&gt; (NewsFolder), with one subfolder per photo or file.
    ''' </summary>
    Private ReadOnly Property SliderFolder(id As Integer) As String
        Get
            Return Path.Combine(_Site.FotoPath, "Uvodni-strana", "Slider", id.ToString())
        End Get
    End Property

    Private ReadOnly Property NewsFolder(id As Integer) As String
        Get
            Return Path.Combine(_Site.FotoPath, "Aktuality", id.ToString())
        End Get
    End Property

    ' ---------------------------------------------------------------- slider

    <Fact>
    Public Sub NewSlideIsSavedAndListed()
        Dim b As New Browser
        b.Login()
        b.Get("/Uvodni-strana-slider.html")
        ' The Slider tab is marked as the selected one.
        Assert.Contains("<li class=""selected"" onclick=""location.href='/Uvodni-strana-slider.html';"">Slider</li>", b.Html)
        b.Post("ctl00$cmdNovy")
        Assert.Equal("/Uvodni-strana-slider-upravit.html", b.Url.AbsolutePath)
        ' A blank page is titled "Nový snímek", and a saved one "Upravit snímek" (647).
        Assert.Contains("Nový snímek", b.Html)
        Dim heading As String = Unique("Snímek")
        ' No chkZobrazit is given, yet the saved slide is shown (651).
        b.Post("ctl00$cmdSave", Values("ctl00$txtNadpis", heading, "ctl00$ddIstexttop", "1"))
        Assert.Equal("/Uvodni-strana-slider.html", b.Url.AbsolutePath)
        Dim id As Integer = RowId(b.Html, heading)
        ' A real id must be found; the deletion tests take RowId's 0 to mean that no row has the
        ' heading.
        Assert.NotEqual(0, id)
        Assert.Contains("href=""/id-" & id & "/Uvodni-strana-slider-upravit.html""", b.Html)

        b.Get("/id-" & id & "/Uvodni-strana-slider-upravit.html")
        Assert.Contains("Upravit snímek", b.Html)
        Dim f = b.Fields()
        Assert.Equal(heading, f("ctl00$txtNadpis"))
        Assert.Equal("1", f("ctl00$ddIstexttop"))
        Assert.True(f.ContainsKey("ctl00$chkZobrazit"))
    End Sub

    <Fact>
    Public Sub SlideEditedWithShownUnchecked_StaysHidden()
        ' A new record's page ticks "shown" on every load; the posted, unticked box must still win.
        Dim b As New Browser
        b.Login()
        Dim heading As String = Unique("Skrytý snímek")
        ' Created with the box unticked; the reload (662) shows the unticked box was stored,
        ' although the new page had it ticked.
        Dim id As Integer = NewSlide(b, heading, "0", shown:=False)
        b.Get("/id-" & id & "/Uvodni-strana-slider-upravit.html")
        Assert.False(b.Fields().ContainsKey("ctl00$chkZobrazit"))
        ' Ticking the box on the edit page is stored too, and ddIstexttop, not named in this post,
        ' keeps the "0" it was made with (666).
        b.Post("ctl00$cmdSave", Values("ctl00$txtNadpis", heading & " 2", "ctl00$chkZobrazit", "on"))
        b.Get("/id-" & id & "/Uvodni-strana-slider-upravit.html")
        Assert.Equal(heading & " 2", b.Fields()("ctl00$txtNadpis"))
        Assert.Equal("0", b.Fields()("ctl00$ddIstexttop"))
        Assert.True(b.Fields().ContainsKey("ctl00$chkZobrazit"))
    End Sub

    <Fact>
    Public Sub SlidePhotoIsUploadedWithThumbnails()
        Dim b As New Browser
        b.Login()
        Dim id As Integer = NewSlide(b, Unique("Fotka"))
        b.Get("/id-" & id & "/Uvodni-strana-slider-upravit.html")
        ' An upload alone, with no other values posted, stays on the slide's edit page.
        b.Post("", Nothing, Upload("ctl00$cmdFoto", "Slunce leto.png", 400, 300))
        Assert.Equal("/id-" & id & "/Uvodni-strana-slider-upravit.html", b.Url.AbsolutePath)
        Dim v1 As String = Path.Combine(SliderFolder(id), "v1")
        ' The upload is kept as original.png beside the thumbnails.
        Assert.True(File.Exists(Path.Combine(v1, "original.png")))
        ' Nahled1 keeps the 400-pixel width and Nahled2 is 250 wide; the space in "Slunce
        ' leto.png" becomes a hyphen in the stored name.
        Assert.Equal(400, PngWidth(Path.Combine(v1, "Nahled1", "Slunce-leto.png")))
        Assert.Equal(250, PngWidth(Path.Combine(v1, "Nahled2", "Slunce-leto.png")))
        Dim src As String = "/Foto/Uvodni-strana/Slider/" & id & "/v1/Nahled2/Slunce-leto.png"
        Assert.Contains("<img src=""http://localhost:17330" & src & """", b.Html)
        ' Once a photo exists, the page offers its delete control in place of the file input.
        Assert.Contains("ctl00$cmdFotoDelete", b.Html)
        Assert.DoesNotContain("type=""file""", b.Html)
        b.Get("/Uvodni-strana-slider.html")
        Assert.Contains(src, b.Html)
        ' nginx serves the thumbnail (Get fails on anything but 200).
        Assert.Contains("PNG", New Browser().Get(src))
    End Sub

    <Fact>
    Public Sub PhotoUploadedOnANewSlidesPage_CreatesTheSlide()
        Dim b As New Browser
        b.Login()
        Dim heading As String = Unique("Nový s fotkou")
        b.Get("/Uvodni-strana-slider-upravit.html")
        ' The heading is posted with the upload, so the slide is saved first and the address gains
        ' its id.
        b.Post("", Values("ctl00$txtNadpis", heading), Upload("ctl00$cmdFoto", "a.png", 300, 200))
        Dim m As Match = Regex.Match(b.Url.AbsolutePath, "^/id-(\d+)/Uvodni-strana-slider-upravit.html$")
        Assert.True(m.Success, b.Url.ToString())
        ' The typed heading survives that first save.
        Assert.Equal(heading, b.Fields()("ctl00$txtNadpis"))
        Assert.Contains("/Foto/Uvodni-strana/Slider/" & m.Groups(1).Value & "/v1/Nahled2/a.png", b.Html)
    End Sub

    <Fact>
    Public Sub SlidePhotoIsDeleted()
        Dim b As New Browser
        b.Login()
        Dim id As Integer = NewSlide(b, Unique("Bez fotky"))
        b.Get("/id-" & id & "/Uvodni-strana-slider-upravit.html")
        b.Post("", Nothing, Upload("ctl00$cmdFoto", "x.png", 300, 200))
        ' Waits so that the upload's files are old enough for the directory delete to remove them.
        WaitForFilesToAge()
        b.Post("", Values("__EVENTTARGET", "ctl00$cmdFotoDelete"))
        Assert.Equal("/id-" & id & "/Uvodni-strana-slider-upravit.html", b.Url.AbsolutePath)
        ' Deleting the photo removes the slide's whole folder and brings back the file input.
        Assert.False(Directory.Exists(SliderFolder(id)))
        Assert.DoesNotContain("/Nahled2/x.png", b.Html)
        Assert.Contains("type=""file""", b.Html)
    End Sub

    <Fact>
    Public Sub SlideIsDeletedAfterConfirmation()
        Dim b As New Browser
        b.Login()
        Dim heading As String = Unique("Smazat")
        Dim id As Integer = NewSlide(b, heading)
        b.Get("/id-" & id & "/Uvodni-strana-slider-upravit.html")
        ' A photo is added, so deleting the slide must also remove its folder (742).
        b.Post("", Nothing, Upload("ctl00$cmdFoto", "x.png", 300, 200))
        b.Get("/Uvodni-strana-slider.html")
        Dim url As String = "/id-" & id & "/Uvodni-strana-slider-odstranit.html"
        Assert.Contains("ConfirmDelete('Odstranit snímek', 'Opravdu chcete odstranit snímek?','" & url & "','','')", b.Html)

        ' Not logged in, the delete page deletes nothing.
        Call New Browser().Get("/Pages/Uvodni-strana/Slider-odstranit.aspx?id=" & id)
        b.Get("/Uvodni-strana-slider.html")
        ' The slide is still listed under the same id after the anonymous request.
        Assert.Equal(id, RowId(b.Html, heading))

        WaitForFilesToAge()
        b.Get(url)
        Assert.Equal("/Uvodni-strana-slider.html", b.Url.AbsolutePath)
        Assert.Contains("ShowNotify('Snímek je odstraněný.', 5, 0);", b.Html)
        ' The slide is gone from the list (RowId 0) and from disk.
        Assert.Equal(0, RowId(b.Html, heading))
        Assert.False(Directory.Exists(SliderFolder(id)))
    End Sub

    <Fact>
    Public Sub SlidesReorderedByDragging_KeepTheOrder()
        Dim b As New Browser
        b.Login()
        Dim a As Integer = NewSlide(b, Unique("A"))
        Dim c As Integer = NewSlide(b, Unique("B"))
        Dim d As Integer = NewSlide(b, Unique("C"))
        b.Get("/Uvodni-strana-slider.html")
        ' SortTable() on the list is what makes its rows draggable.
        Assert.Contains("SortTable();", b.Html)
        ' The order d, a, c, sent as row ids in the way the drag script posts them.
        b.Reorder("sort" & d, "sort" & a, "sort" & c)
        b.Get("/Uvodni-strana-slider.html")
        ' Slides from other tests share the list, so only these three are picked out, keeping
        ' their order on the page.
        Assert.Equal({d, a, c}, RowIds(b.Html, "tr").Where(Function(i) i = a OrElse i = c OrElse i = d).ToArray())
    End Sub

    ' ---------------------------------------------------------------- news

    <Fact>
    Public Sub NewsListPageSavesTextsCountAndSeo()
        Dim b As New Browser
        b.Login()
        b.Get("/Aktuality-seznam.html")
        ' txtLink is posted with a space and comes back as "Aktuality-firmy" (777), with the space
        ' replaced by a hyphen.
        b.Post("ctl00$cmdSave", Values("ctl00$txtNadpis", "Aktuality firmy", "ctl00$txtText", "Novinky ze života",
            "ctl00$txtPocet_hlavni_strana", "4", "ctl00$txtHorniMenuText", "Novinky", "ctl00$txtTitle", "Titulek aktualit",
            "ctl00$txtLink", "Aktuality firmy", "ctl00$txtDescription", "Popis aktualit"))
        Assert.Equal("/Aktuality-seznam.html", b.Url.AbsolutePath)
        Assert.Contains("ShowNotify('Nastavení stránky je uložené.', 5, 0);", b.Html)
        Dim f = b.Fields()
        Assert.Equal("Aktuality firmy", f("ctl00$txtNadpis"))
        Assert.Equal("Novinky ze života", f("ctl00$txtText"))
        Assert.Equal("4", f("ctl00$txtPocet_hlavni_strana"))
        Assert.Equal("Novinky", f("ctl00$txtHorniMenuText"))
        Assert.Equal("Titulek aktualit", f("ctl00$txtTitle"))
        Assert.Equal("Aktuality-firmy", f("ctl00$txtLink"))
        Assert.Equal("Popis aktualit", f("ctl00$txtDescription"))
    End Sub

    <Fact>
    Public Sub NewNewsIsSavedAndListedWithItsDate()
        Dim b As New Browser
        b.Login()
        b.Get("/Aktuality-seznam.html")
        b.Post("ctl00$cmdNovy")
        Assert.Equal("/Aktuality-upravit.html", b.Url.AbsolutePath)
        Dim heading As String = Unique("Otevíráme")
        ' ddFoto_umisteni "3" is a photo placement value, read back at 805.
        b.Post("ctl00$cmdSave", Values("ctl00$txtNadpis", heading, "ctl00$txtPopis", "<p>Nová <b>pobočka</b></p>",
            "ctl00$ddDatum", "2026-03-15", "ctl00$ddFoto_umisteni", "3"))
        Assert.Equal("/Aktuality-seznam.html", b.Url.AbsolutePath)
        Dim id As Integer = RowId(b.Html, heading)
        Assert.NotEqual(0, id)
        Dim row As String = Regex.Match(b.Html, "<tr id=""sort" & id & """>.*?</tr>", RegexOptions.Singleline).Value
        ' The list date's form depends on the culture, so either day then month or month then day
        ' is accepted, each with any separators and an optional leading zero; for example,
        ' "15.03.2026" matches 15, ".", 03, ".", 2026, and "3/15/2026" matches the other branch.
        Assert.Matches("(15\D+0?3|0?3\D+15)\D+2026", row)
        ' New items are shown, so the row has no red label.
        Assert.DoesNotContain("label-red", row)
        ' A new item goes to the top of the list.
        Assert.Equal(id, RowIds(b.Html, "tr").First())

        b.Get("/id-" & id & "/Aktuality-upravit.html")
        Dim f = b.Fields()
        Assert.Equal(heading, f("ctl00$txtNadpis"))
        ' The editor's HTML comes back exactly as posted.
        Assert.Equal("<p>Nová <b>pobočka</b></p>", f("ctl00$txtPopis"))
        ' The date comes back in the same yyyy-MM-dd form it was posted in.
        Assert.Equal("2026-03-15", f("ctl00$ddDatum"))
        Assert.Equal("3", f("ctl00$ddFoto_umisteni"))
        Assert.True(f.ContainsKey("ctl00$chkZobrazit"))
        ' The SEO link is made from the heading.
        Assert.StartsWith("Oteviram", f("ctl00$txtLink"))
    End Sub

    <Fact>
    Public Sub NewsIsEdited()
        Dim b As New Browser
        b.Login()
        Dim heading As String = Unique("Upravit")
        Dim id As Integer = NewNews(b, heading)
        b.Get("/id-" & id & "/Aktuality-upravit.html")
        ' Changes the heading and the date, unticks shown and sets placement 8 in one save; the
        ' list row then carries the red hidden label and the new date.
        b.Post("ctl00$cmdSave", Values("ctl00$txtNadpis", heading & " změna", "ctl00$ddDatum", "2025-12-24",
            "ctl00$chkZobrazit", Nothing, "ctl00$ddFoto_umisteni", "8"))
        Dim row As String = Regex.Match(b.Html, "<tr id=""sort" & id & """>.*?</tr>", RegexOptions.Singleline).Value
        Assert.Contains(heading & " změna", row)
        Assert.Contains("label-red", row)
        Assert.Matches("(24\D+12|12\D+24)\D+2025", row)
        b.Get("/id-" & id & "/Aktuality-upravit.html")
        Assert.False(b.Fields().ContainsKey("ctl00$chkZobrazit"))
        Assert.Equal("8", b.Fields()("ctl00$ddFoto_umisteni"))
    End Sub

    <Fact>
    Public Sub NewsInEnglish_WritesTheEnglishColumns()
        Dim b As New Browser
        b.Login()
        Dim heading As String = Unique("Česky")
        Dim id As Integer = NewNews(b, heading)
        b.Get("/ChangeLanguage.aspx?lang=en")
        b.Get("/id-" & id & "/Aktuality-upravit.html")
        ' In English the heading field is empty, with the Czech heading shown beside it.
        Assert.Equal("", b.Fields()("ctl00$txtNadpis"))
        Assert.Contains(">" & heading & "</span>", b.Html)
        ' This save writes only the English heading and shown flag; the Czech heading is unchanged
        ' (850).
        b.Post("ctl00$cmdSave", Values("ctl00$txtNadpis", "In English", "ctl00$chkZobrazit", "on"))
        ' Still unnamed in English items show their Czech heading greyed in the English list.
        Dim other As String = Unique("Jen česky")
        b.Get("/ChangeLanguage.aspx?lang=cz")
        ' A second item is made in Czech only, to see how an untranslated item shows in the
        ' English list.
        NewNews(b, other)
        b.Get("/ChangeLanguage.aspx?lang=en")
        b.Get("/Aktuality-seznam.html")
        Assert.Contains("In English", Regex.Match(b.Html, "<tr id=""sort" & id & """>.*?</tr>", RegexOptions.Singleline).Value)
        ' That item appears in the English list with its Czech heading in the lokalizace-empty
        ' span.
        Assert.Contains("<span class=""lokalizace-empty"">" & other & "</span>", b.Html)
        b.Get("/ChangeLanguage.aspx?lang=cz")
        b.Get("/id-" & id & "/Aktuality-upravit.html")
        Assert.Equal(heading, b.Fields()("ctl00$txtNadpis"))
    End Sub

    <Fact>
    Public Sub NewsMainPhotoIsUploadedAndDeleted()
        Dim b As New Browser
        b.Login()
        Dim id As Integer = NewNews(b, Unique("Hlavní foto"))
        b.Get("/id-" & id & "/Aktuality-upravit.html")
        ' cmdFoto1 is the main photo, stored in the item's folder "01".
        b.Post("", Nothing, Upload("ctl00$cmdFoto1", "Hlavni foto.png", 800, 400))
        Assert.Equal("/id-" & id & "/Aktuality-upravit.html", b.Url.AbsolutePath)
        Dim v1 As String = Path.Combine(NewsFolder(id), "01", "v1")
        ' The thumbnail widths for an 800 × 400 upload are 800 for Nahled1, 250 for Nahled2 and
        ' 600 for Nahled3; the space in the name becomes a hyphen.
        Assert.Equal(800, PngWidth(Path.Combine(v1, "Nahled1", "Hlavni-foto.png")))
        Assert.Equal(250, PngWidth(Path.Combine(v1, "Nahled2", "Hlavni-foto.png")))
        Assert.Equal(600, PngWidth(Path.Combine(v1, "Nahled3", "Hlavni-foto.png")))
        Assert.Contains("/Foto/Aktuality/" & id & "/01/v1/Nahled2/Hlavni-foto.png", b.Html)

        WaitForFilesToAge()
        b.Post("", Values("__EVENTTARGET", "ctl00$cmdFoto1Delete"))
        ' Deleting the main photo removes folder 01 and brings back the cmdFoto1 file input.
        Assert.False(Directory.Exists(Path.Combine(NewsFolder(id), "01")))
        Assert.DoesNotContain("Hlavni-foto.png", b.Html)
        Assert.Contains("name=""ctl00$cmdFoto1""", b.Html)
    End Sub

    <Fact>
    Public Sub NewsFileIsAttachedAndDeleted()
        Dim b As New Browser
        b.Login()
        Dim id As Integer = NewNews(b, Unique("Příloha"))
        b.Get("/id-" & id & "/Aktuality-upravit.html")
        ' Content that begins with the PDF header; the stored copy must match it byte for byte
        ' (883).
        Dim pdf As Byte() = Text.Encoding.ASCII.GetBytes("%PDF-1.4 cenik")
        ' The file's description is posted with the upload and kept (885).
        b.Post("", Values("ctl00$txtSouborPopis", "Ceník"), {("ctl00$cmdSoubor", "Cenik 2026.pdf", pdf)})
        ' Files go to Soubor/v1, named with spaces turned into hyphens.
        Dim file As String = Path.Combine(NewsFolder(id), "Soubor", "v1", "Cenik-2026.pdf")
        Assert.Equal(pdf, IO.File.ReadAllBytes(file))
        Assert.Contains(">Cenik-2026.pdf</span>", b.Html)
        Assert.Equal("Ceník", b.Fields()("ctl00$txtSouborPopis"))
        ' While a file is attached the upload input is gone; deleting the file (889) brings the
        ' input back and removes the Soubor folder.
        Assert.DoesNotContain("name=""ctl00$cmdSoubor""", b.Html)

        WaitForFilesToAge()
        b.Post("", Values("__EVENTTARGET", "ctl00$cmdSouborDelete"))
        Assert.False(Directory.Exists(Path.Combine(NewsFolder(id), "Soubor")))
        Assert.DoesNotContain("Cenik-2026.pdf", b.Html)
        Assert.Contains("name=""ctl00$cmdSoubor""", b.Html)

        ' A file of another kind, such as a page the web server would run, is not taken.
        b.Post("", Nothing, {("ctl00$cmdSoubor", "stranka.aspx", Text.Encoding.ASCII.GetBytes("<p>Ceník</p>"))})
        ' No Soubor folder is made for the .aspx file, and the input stays.
        Assert.False(Directory.Exists(Path.Combine(NewsFolder(id), "Soubor")))
        Assert.Contains("name=""ctl00$cmdSoubor""", b.Html)
    End Sub

    <Fact>
    Public Sub GalleryPhotosAreUploaded()
        Dim b As New Browser
        b.Login()
        Dim id As Integer = NewNews(b, Unique("Galerie"))
        b.Get("/id-" & id & "/Aktuality-upravit.html")
        Assert.Contains("Není nalezená žádná fotografie.", b.Html)
        ' Two files under one field name, as from a file input that takes several files at once.
        b.Post("", Nothing, {("ctl00$cmdFoto", "g1.png", Pictures.Png(400, 300)), ("ctl00$cmdFoto", "g2.png", Pictures.Png(200, 300))})
        Assert.Equal("/id-" & id & "/Aktuality-upravit.html", b.Url.AbsolutePath)
        ' RowIds over the gallery's li items gives one id per photo, in page order; each photo has
        ' a folder of that id under the item.
        Dim photos = RowIds(b.Html, "li")
        Assert.Equal(2, photos.Count)
        Dim v1 As String = Path.Combine(NewsFolder(id), photos(0).ToString(), "v1")
        Assert.Equal(400, PngWidth(Path.Combine(v1, "Nahled1", "g1.png")))
        ' For the 400 × 300 upload, Nahled1 keeps 400 pixels and Nahled3 is 200 wide.
        Assert.Equal(200, PngWidth(Path.Combine(v1, "Nahled3", "g1.png")))
        Assert.Contains("/Foto/Aktuality/" & id & "/" & photos(1) & "/v1/Nahled3/g2.png", b.Html)
        ' Each gallery photo opens its own edit page, addressed by the item id and the photo id.
        Assert.Contains("location.href='/zaznamid-" & id & "-" & photos(0) & "/Aktuality-foto-upravit.html'", b.Html)
        ' SortUL() makes the gallery's items draggable.
        Assert.Contains("SortUL();", b.Html)
    End Sub

    <Fact>
    Public Sub GalleryUploadedOnANewNewsPage_CreatesTheNews()
        Dim b As New Browser
        b.Login()
        Dim heading As String = Unique("Rovnou galerie")
        b.Get("/Aktuality-upravit.html")
        ' The upload on a blank news page saves the item first, and the address gains its id.
        b.Post("", Values("ctl00$txtNadpis", heading, "ctl00$ddDatum", "2026-01-02"), Upload("ctl00$cmdFoto", "n.png", 200, 200))
        Dim m As Match = Regex.Match(b.Url.AbsolutePath, "^/id-(\d+)/Aktuality-upravit.html$")
        Assert.True(m.Success, b.Url.ToString())
        Assert.Equal(heading, b.Fields()("ctl00$txtNadpis"))
        ' Exactly one photo is in the new item's gallery.
        Assert.Single(RowIds(b.Html, "li"))
        Assert.Contains("/Foto/Aktuality/" & m.Groups(1).Value & "/", b.Html)
    End Sub

    <Fact>
    Public Sub GalleryPhotosAreReordered()
        Dim b As New Browser
        b.Login()
        Dim id As Integer = NewNews(b, Unique("Pořadí fotek"))
        b.Get("/id-" & id & "/Aktuality-upravit.html")
        b.Post("", Nothing, {("ctl00$cmdFoto", "p1.png", Pictures.Png(50, 50)), ("ctl00$cmdFoto", "p2.png", Pictures.Png(50, 50)), ("ctl00$cmdFoto", "p3.png", Pictures.Png(50, 50))})
        Dim p = RowIds(b.Html, "li")
        ' Only these three photos are in this item, so the whole gallery order is compared (943).
        b.Reorder("sort" & p(2), "sort" & p(0), "sort" & p(1))
        b.Get("/id-" & id & "/Aktuality-upravit.html")
        Assert.Equal({p(2), p(0), p(1)}, RowIds(b.Html, "li").ToArray())
    End Sub

    <Fact>
    Public Sub GalleryPhotoIsEdited()
        Dim b As New Browser
        b.Login()
        Dim heading As String = Unique("Úprava fotky")
        Dim id As Integer = NewNews(b, heading)
        b.Get("/id-" & id & "/Aktuality-upravit.html")
        b.Post("", Nothing, Upload("ctl00$cmdFoto", "e1.png", 300, 300))
        ' Single fails unless exactly one photo was made.
        Dim photo As Integer = RowIds(b.Html, "li").Single()
        Dim page As String = "/zaznamid-" & id & "-" & photo & "/Aktuality-foto-upravit.html"
        b.Get(page)
        ' The breadcrumb shows the heading HTML-encoded, Ú as &#218;.
        Assert.Contains("<a href=""/id-" & id & "/Aktuality-upravit.html"">" & heading.Replace("Ú", "&#218;") & "</a>", b.Html)
        Assert.Contains("/Foto/Aktuality/" & id & "/" & photo & "/v1/Nahled3/e1.png", b.Html)
        ' Saving the photo's caption and placement leads back to the item's edit page.
        b.Post("ctl00$cmdSave", Values("ctl00$txtPopis", "Popisek fotky", "ctl00$ddFoto_umisteni", "7"))
        Assert.Equal("/id-" & id & "/Aktuality-upravit.html", b.Url.AbsolutePath)
        b.Get(page)
        Assert.Equal("Popisek fotky", b.Fields()("ctl00$txtPopis"))
        Assert.Equal("7", b.Fields()("ctl00$ddFoto_umisteni"))

        ' The photo is replaced: removed, then a new one uploaded as the next version.
        WaitForFilesToAge()
        b.Post("", Values("__EVENTTARGET", "ctl00$cmdFotoDelete"))
        Assert.Equal(page, b.Url.AbsolutePath)
        ' Deleting the photo removes its folder but keeps the photo record: the page stays and
        ' offers the file input.
        Assert.False(Directory.Exists(Path.Combine(NewsFolder(id), photo.ToString())))
        Assert.Contains("name=""ctl00$cmdFoto""", b.Html)
        b.Post("", Nothing, Upload("ctl00$cmdFoto", "e2.png", 300, 300))
        Assert.Equal(page, b.Url.AbsolutePath)
        ' The new upload is stored as v2, so its address differs from the removed v1 one, and the
        ' caption saved earlier is kept (976).
        Assert.Contains("/Foto/Aktuality/" & id & "/" & photo & "/v2/Nahled3/e2.png", b.Html)
        Assert.True(File.Exists(Path.Combine(NewsFolder(id), photo.ToString(), "v2", "Nahled1", "e2.png")))
        Assert.Equal("Popisek fotky", b.Fields()("ctl00$txtPopis"))
    End Sub

    <Fact>
    Public Sub GalleryPhotoIsDeleted()
        Dim b As New Browser
        b.Login()
        Dim id As Integer = NewNews(b, Unique("Smazat fotku"))
        b.Get("/id-" & id & "/Aktuality-upravit.html")
        b.Post("", Nothing, {("ctl00$cmdFoto", "d1.png", Pictures.Png(50, 50)), ("ctl00$cmdFoto", "d2.png", Pictures.Png(50, 50))})
        Dim p = RowIds(b.Html, "li")
        ' Each photo's delete address is passed to ConfirmDelete in the page.
        Dim url As String = "/zaznamid-" & id & "-" & p(0) & "/Aktuality-foto-odstranit.html"
        Assert.Contains("'" & url & "'", b.Html)

        ' A browser that never logged in asks for the delete page itself, with kat as the item and
        ' id as the photo; both photos remain (992).
        Call New Browser().Get("/Pages/Aktuality/Foto-odstranit.aspx?kat=" & id & "&id=" & p(0))
        b.Get("/id-" & id & "/Aktuality-upravit.html")
        Assert.Equal(p, RowIds(b.Html, "li"))

        WaitForFilesToAge()
        b.Get(url)
        Assert.Equal("/id-" & id & "/Aktuality-upravit.html", b.Url.AbsolutePath)
        Assert.Contains("ShowNotify('Fotografie je odstraněná.', 5, 0);", b.Html)
        ' Only p(1) is left, on the page and on disk.
        Assert.Equal({p(1)}, RowIds(b.Html, "li").ToArray())
        Assert.False(Directory.Exists(Path.Combine(NewsFolder(id), p(0).ToString())))
        Assert.True(Directory.Exists(Path.Combine(NewsFolder(id), p(1).ToString())))
    End Sub

    <Fact>
    Public Sub NewsIsDeleted_WithItsGalleryAndLinkOnly()
        Dim b As New Browser
        b.Login()
        Dim heading As String = Unique("Smazat zprávu")
        Dim id As Integer = NewNews(b, heading)
        b.Get("/id-" & id & "/Aktuality-upravit.html")
        ' The SEO link made from this heading, kept to compare with a later item of the same
        ' heading.
        Dim link As String = b.Fields()("ctl00$txtLink")
        Dim keep As Integer = NewNews(b, Unique("Zůstane"))
        ' Both items get a gallery photo, so the delete must remove one folder and leave the
        ' other.
        For Each n In {id, keep}
            b.Get("/id-" & n & "/Aktuality-upravit.html")
            b.Post("", Nothing, Upload("ctl00$cmdFoto", "z.png", 50, 50))
        Next
        b.Get("/Aktuality-seznam.html")
        Dim url As String = "/id-" & id & "/Aktuality-odstranit.html"
        Assert.Contains("ConfirmDelete('Odstranit aktualitu', 'Opravdu chcete odstranit aktualitu?','" & url & "','','')", b.Html)

        ' An anonymous request, after which the item is still listed (1022).
        Call New Browser().Get("/Pages/Aktuality/Odstranit.aspx?id=" & id)
        b.Get("/Aktuality-seznam.html")
        Assert.Equal(id, RowId(b.Html, heading))

        WaitForFilesToAge()
        b.Get(url)
        Assert.Equal("/Aktuality-seznam.html", b.Url.AbsolutePath)
        Assert.Contains("ShowNotify('Aktualita je odstraněná.', 5, 0);", b.Html)
        Assert.Equal(0, RowId(b.Html, heading))
        ' The whole item folder, with its gallery, is gone.
        Assert.False(Directory.Exists(NewsFolder(id)))
        ' The other item keeps its gallery.
        b.Get("/id-" & keep & "/Aktuality-upravit.html")
        Assert.Single(RowIds(b.Html, "li"))
        Assert.True(Directory.Exists(NewsFolder(keep)))
        ' The deleted item's SEO address is free again.
        Dim again As Integer = NewNews(b, heading)
        b.Get("/id-" & again & "/Aktuality-upravit.html")
        ' A new item with the same heading gets the very same link, which it can only do if the
        ' deleted item's link was released.
        Assert.Equal(link, b.Fields()("ctl00$txtLink"))
    End Sub

    <Fact>
    Public Sub NewsReorderedByDragging_KeepTheOrder()
        Dim b As New Browser
        b.Login()
        Dim a As Integer = NewNews(b, Unique("N1"))
        Dim c As Integer = NewNews(b, Unique("N2"))
        Dim d As Integer = NewNews(b, Unique("N3"))
        b.Get("/Aktuality-seznam.html")
        Assert.Contains("SortTable();", b.Html)
        ' The order a, d, c; other items share the list, so only these three are compared, in page
        ' order (1051).
        b.Reorder("sort" & a, "sort" & d, "sort" & c)
        b.Get("/Aktuality-seznam.html")
        Assert.Equal({a, d, c}, RowIds(b.Html, "tr").Where(Function(i) i = a OrElse i = c OrElse i = d).ToArray())
    End Sub
End Class
