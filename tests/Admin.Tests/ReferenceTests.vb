Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

' Issue 6: references (Reference) and their categories.
<Collection("Site")>
Public Class ReferenceTests
    ''' <summary>
    ''' The shared site fixture, which xUnit hands in for the "Site" collection. Its FotoPath roots
    ''' every on-disk photo check, and its Sql runs the direct database counts.
    ''' </summary>
    Private ReadOnly _Site As SiteFixture

    Public Sub New(site As SiteFixture)
        _Site = site
    End Sub

    ''' <summary>
    ''' Builds one file part per name, all under the same form field, each a freshly generated
    ''' 120×90 PNG as a (field, file name, bytes) tuple. For example, Upload("ctl00$cmdFoto",
    ''' "a.png", "b.png") yields two parts both named ctl00$cmdFoto, which is how the tests choose
    ''' several files in one post.
    ''' </summary>
    Private Shared Function Upload(field As String, ParamArray names As String()) As (String, String, Byte())()
        Return names.Select(Function(n) (field, n, Pictures.Png(120, 90))).ToArray()
    End Function

    ''' <summary>
    ''' Opens the edit page with no id in its address so the save creates a category, then reads the
    ''' new id by finding the heading in the page the save lands on. Callers pass Unique(...)
    ''' headings so the lookup cannot hit another test's row; seoTitle defaults to an empty title.
    ''' </summary>
    Private Function NewCategory(b As Browser, heading As String, Optional seoTitle As String = "") As Integer
        b.Get("/Reference-kategorie-upravit.html")
        b.Post("ctl00$cmdSave", Values("ctl00$txtNadpis", heading, "ctl00$txtTitle", seoTitle))
        Return RowId(b.Html, heading)
    End Function

    ''' <summary>
    ''' The address carries the category id and a record id of 0, which opens a new reference in
    ''' category kat. After the save, the id is read from the list the browser ends on, which
    ''' NewReferenceIsSavedAndListedInItsCategory shows is that category's reference list.
    ''' </summary>
    Private Function NewReference(b As Browser, kat As Integer, heading As String) As Integer
        b.Get("/zaznamid-" & kat & "-0/Reference-upravit.html")
        b.Post("ctl00$cmdSave", Values("ctl00$txtNadpis", heading))
        Return RowId(b.Html, heading)
    End Function

    ''' <summary>
    ''' Turns each part into a string and joins the fixture's photo root, "Projekty" and the parts
    ''' into the on-disk path. For example, Folder(5, "Rocnik") gives FotoPath\Projekty\5\Rocnik.
    ''' Parts mix integers and strings, hence Object and CStr.
    ''' </summary>
    Private ReadOnly Property Folder(ParamArray parts As Object()) As String
        Get
            Return Path.Combine({_Site.FotoPath, "Projekty"}.Concat(parts.Select(Function(p) CStr(p))).ToArray())
        End Get
    End Property

    ' ---------------------------------------------------------------- categories

    <Fact>
    Public Sub ListWithNoCategory_OffersToAddOne()
        ' Empties the site of categories, which is shared data; tests in one xUnit collection run
        ' one after another, so no other test here is creating categories meanwhile.
        Dim b As New Browser
        b.Login()
        b.Get("/Reference-kategorie-seznam.html")
        ' Each id found in a table row of the category list is deleted by a plain GET on its
        ' delete address.
        For Each id In RowIds(b.Html, "tr")
            b.Get("/id-" & id & "/Reference-kategorie-odstranit.html")
        Next
        b.Get("/Reference-seznam.html")
        Assert.Contains("Není nalezená žádná kategorie.", b.Html)
        Assert.DoesNotContain("ctl00$ddKategorie", b.Html)
        Assert.DoesNotContain("ctl00$cmdNovy", b.Html)
        ' The link target is taken from the page itself, so the test checks where the "Přidat
        ' kategorii" link really points rather than assuming it.
        Dim link As String = Regex.Match(b.Html, "href=""([^""]*)"">Přidat kategorii</a>").Groups(1).Value
        b.Get(link)
        Assert.Equal("/Reference-kategorie-upravit.html", b.Url.AbsolutePath)
        Assert.Contains("nová kategorie", b.Html)
    End Sub

    <Fact>
    Public Sub NewCategoryIsSavedAndListedWithItsSeo()
        Dim b As New Browser
        b.Login()
        Dim heading As String = Unique("Stavby")
        b.Get("/Reference-kategorie-seznam.html")
        b.Post("ctl00$cmdNovy")
        Assert.Equal("/Reference-kategorie-upravit.html", b.Url.AbsolutePath)
        ' A new category starts with the show box ticked. The save below posts Nothing for it, and
        ' the reloaded form then lacks the field, so the category comes back hidden.
        Assert.Equal("on", b.Fields()("ctl00$chkZobrazit"))
        b.Post("ctl00$cmdSave", Values("ctl00$txtNadpis", heading, "ctl00$txtText", "<p>Domy a byty</p>", "ctl00$chkZobrazit", Nothing,
            "ctl00$txtTitle", "Titulek " & heading, "ctl00$txtLink", "Odkaz " & heading, "ctl00$txtDescription", "Popis kategorie"))
        Assert.Equal("/Reference-kategorie-seznam.html", b.Url.AbsolutePath)
        Dim id As Integer = RowId(b.Html, heading)
        Assert.NotEqual(0, id)
        ' Not shown: the red label before the heading.
        Assert.Contains("<span class=""label label-red""> </span>&nbsp;" & heading, b.Html)

        b.Get("/id-" & id & "/Reference-kategorie-upravit.html")
        Dim f = b.Fields()
        Assert.Equal(heading, f("ctl00$txtNadpis"))
        Assert.Equal("<p>Domy a byty</p>", f("ctl00$txtText"))
        Assert.False(f.ContainsKey("ctl00$chkZobrazit"))
        Assert.Equal("Titulek " & heading, f("ctl00$txtTitle"))
        ' The link is stored with each space turned into a hyphen, so "Odkaz Stavby" is read back
        ' as "Odkaz-Stavby".
        Assert.Equal("Odkaz-" & heading.Replace(" ", "-"), f("ctl00$txtLink"))
        Assert.Equal("Popis kategorie", f("ctl00$txtDescription"))

        ' The reference list offers it in its combo.
        b.Get("/Reference-seznam.html")
        ' The option is matched by the id as its value and the escaped heading as its text. Other
        ' attributes may sit between them, such as selected.
        Assert.Matches("<option value=""" & id & """[^>]*>\s*" & Regex.Escape(heading), b.Html)
    End Sub

    <Fact>
    Public Sub CategoryPhotoIsUploadedShownAndDeleted()
        Dim b As New Browser
        b.Login()
        Dim heading As String = Unique("Foto")
        ' Chosen on the new category's page: the upload saves the category first.
        b.Get("/Reference-kategorie-upravit.html")
        ' The post targets no button: it sends only the heading and the file field to the
        ' still-unsaved category's page, and the site both saves and uploads.
        b.Post("", Values("ctl00$txtNadpis", heading), Upload("ctl00$cmdFoto", "Strecha domu.png"))
        ' The new category's id comes from the address the browser ends on; the anchored pattern
        ' requires that address to be the id-specific edit page.
        Dim id As Integer = CInt(Regex.Match(b.Url.AbsolutePath, "^/id-(\d+)/Reference-kategorie-upravit.html$").Groups(1).Value)
        Assert.Equal(heading, b.Fields()("ctl00$txtNadpis"))
        ' The page shows the Nahled3 size, and the space in the chosen file name becomes a hyphen
        ' in both the address and the file on disk.
        Assert.Contains("<img src=""http://localhost:17330/Foto/Projekty/" & id & "/Rocnik/v1/Nahled3/Strecha-domu.png""", b.Html)
        Assert.True(File.Exists(Folder(id, "Rocnik", "v1", "Nahled3", "Strecha-domu.png")))
        ' Once a photo exists, the upload field is no longer rendered; after the delete below it
        ' comes back.
        Assert.DoesNotContain("name=""ctl00$cmdFoto""", b.Html)

        ' Every photo delete in this class is preceded by this wait.
        WaitForFilesToAge()
        ' The delete is fired the way a link postback is: only __EVENTTARGET names the control,
        ' with no other values.
        b.Post("", Values("__EVENTTARGET", "ctl00$cmdFotoDelete"))
        Assert.Equal("/id-" & id & "/Reference-kategorie-upravit.html", b.Url.AbsolutePath)
        Assert.DoesNotContain("/Rocnik/v1/Nahled3/", b.Html)
        Assert.Contains("name=""ctl00$cmdFoto""", b.Html)
        ' The whole "Rocnik" folder goes, not just the one file.
        Assert.False(Directory.Exists(Folder(id, "Rocnik")))
    End Sub

    <Fact>
    Public Sub CategoriesReorderedByDragging_KeepTheOrder()
        Dim b As New Browser
        b.Login()
        ' Created in the order a, c, d (headings A, B, C); the reorder below moves d to the front.
        Dim a As Integer = NewCategory(b, Unique("A"))
        Dim c As Integer = NewCategory(b, Unique("B"))
        Dim d As Integer = NewCategory(b, Unique("C"))
        ' The page the last NewCategory landed on must carry the drag-sort script that Reorder
        ' imitates.
        Assert.Contains("SortTable();", b.Html)
        b.Reorder("sort" & d, "sort" & a, "sort" & c)
        b.Get("/Reference-kategorie-seznam.html")
        ' Only the three new ids are kept, since categories left by other tests share the list;
        ' their relative order must be d, a, c.
        Assert.Equal({d, a, c}, RowIds(b.Html, "tr").Where(Function(i) i = a OrElse i = c OrElse i = d).ToArray())
    End Sub

    ' The category's references go with it, with their gallery rows and addresses; another
    ' category's reference stays.
    <Fact>
    Public Sub CategoryIsDeletedWithItsReferences()
        Dim b As New Browser
        b.Login()
        Dim heading As String = Unique("Smazat")
        Dim id As Integer = NewCategory(b, heading)
        Dim reference As Integer = NewReference(b, id, Unique("Smazat"))
        b.Get("/zaznamid-" & id & "-" & reference & "/Reference-upravit.html")
        ' One gallery upload gives the reference a projekty.fotografie row, so the category delete
        ' has a photo row to take with it.
        b.Post("", Nothing, Upload("ctl00$cmdFoto", "a.png"))
        ' A reference in a different category, which must survive the delete checked at the end.
        Dim other As Integer = NewReference(b, NewCategory(b, Unique("Kat")), Unique("Zustane"))
        Assert.Equal(1L, _Site.Sql("SELECT count(*) FROM ""projekty.fotografie"" WHERE projektid = $p0", reference))
        ' The reference's address lives in nastaveni.adresy under strankaid 200 with its own id as
        ' zaznamid.
        Assert.Equal(1L, _Site.Sql("SELECT count(*) FROM ""nastaveni.adresy"" WHERE strankaid = 200 AND zaznamid = $p0", reference))
        b.Get("/Reference-kategorie-seznam.html")
        Dim address As String = "/id-" & id & "/Reference-kategorie-odstranit.html"
        ' The exact confirm call is checked, including the warning that the category's references
        ' are removed too.
        Assert.Contains("ConfirmDelete('Odstranit kategorii', 'Opravdu chcete odstranit kategorii? Budou odstraněné všechny reference v této kategorii.','" & address & "','','')", b.Html)
        b.Get(address)
        Assert.Equal("/Reference-kategorie-seznam.html", b.Url.AbsolutePath)
        Assert.Contains("ShowNotify('Kategorie je odstraněná.', 5, 0);", b.Html)
        ' RowId gives 0 when no row carries the heading.
        Assert.Equal(0, RowId(b.Html, heading))
        Assert.Equal(0L, _Site.Sql("SELECT count(*) FROM ""projekty.list"" WHERE id = $p0", reference))
        Assert.Equal(0L, _Site.Sql("SELECT count(*) FROM ""projekty.fotografie"" WHERE projektid = $p0", reference))
        Assert.Equal(0L, _Site.Sql("SELECT count(*) FROM ""nastaveni.adresy"" WHERE strankaid = 200 AND zaznamid = $p0", reference))
        Assert.Equal(1L, _Site.Sql("SELECT count(*) FROM ""projekty.list"" WHERE id = $p0", other))
    End Sub

    ' ---------------------------------------------------------------- references list

    ' Category links are rows of strankaid 200, zaznamid 0 told apart by rocnikid; the list page's
    ' own link (strankaid 200, zaznamid 0) must neither read nor overwrite a category's row.
    <Fact>
    Public Sub ListPageSavesHeadingTextAndSeo_AndLeavesCategorySeoAlone()
        Dim b As New Browser
        b.Login()
        ' A category with its own SEO title; the list page's form must not show it, and the list's
        ' save must not change it.
        Dim kat As Integer = NewCategory(b, Unique("Seo"), "Kategorie titulek")
        b.Get("/Reference-seznam.html")
        Assert.NotEqual("Kategorie titulek", b.Fields()("ctl00$txtTitle"))
        b.Post("ctl00$cmdSave", Values("ctl00$txtNadpis", "Naše reference", "ctl00$txtText", "<p>Co jsme postavili</p>",
            "ctl00$txtHorniMenuText", "Reference", "ctl00$txtTitle", "Seznam titulek", "ctl00$txtLink", "Nase reference", "ctl00$txtDescription", "Seznam popis"))
        Assert.Equal("/Reference-seznam.html", b.Url.AbsolutePath)
        Assert.Contains("ShowNotify('Stránka je uložená.', 5, 0);", b.Html)
        Dim f = b.Fields()
        Assert.Equal("Naše reference", f("ctl00$txtNadpis"))
        Assert.Equal("<p>Co jsme postavili</p>", f("ctl00$txtText"))
        Assert.Equal("Reference", f("ctl00$txtHorniMenuText"))
        Assert.Equal("Seznam titulek", f("ctl00$txtTitle"))
        ' "Nase reference" is saved with its space turned into a hyphen.
        Assert.Equal("Nase-reference", f("ctl00$txtLink"))
        Assert.Equal("Seznam popis", f("ctl00$txtDescription"))

        ' Exactly one address row with strankaid 200, zaznamid 0 and rocnikid 0 has the list's
        ' title, and no row with a nonzero rocnikid does, so no category row was overwritten.
        Assert.Equal(1L, _Site.Sql("SELECT count(*) FROM ""nastaveni.adresy"" WHERE strankaid = 200 AND zaznamid = 0 AND rocnikid = 0 AND titulek = 'Seznam titulek'"))
        Assert.Equal(0L, _Site.Sql("SELECT count(*) FROM ""nastaveni.adresy"" WHERE rocnikid <> 0 AND titulek = 'Seznam titulek'"))
        b.Get("/id-" & kat & "/Reference-kategorie-upravit.html")
        Assert.Equal("Kategorie titulek", b.Fields()("ctl00$txtTitle"))
    End Sub

    <Fact>
    Public Sub PickingAnotherCategory_ShowsItsReferences()
        Dim b As New Browser
        b.Login()
        Dim katA As Integer = NewCategory(b, Unique("Kat A"))
        Dim katB As Integer = NewCategory(b, Unique("Kat B"))
        Dim refA As String = Unique("Ref A"), refB As String = Unique("Ref B")
        NewReference(b, katA, refA)
        NewReference(b, katB, refB)
        ' The id segment of the list address picks which category's references are shown.
        b.Get("/id-" & katA & "/Reference-seznam.html")
        Assert.Contains(refA, b.Html)
        Assert.DoesNotContain(refB, b.Html)
        ' The combo posts back on change; the next post imitates that postback with the other
        ' category chosen.
        Assert.Equal("__doPostBack('ctl00$ddKategorie','')", Browser.Attr(Regex.Match(b.Html, "<select[^>]*>").Value, "onchange"))
        b.Post("", Values("__EVENTTARGET", "ctl00$ddKategorie", "ctl00$ddKategorie", katB.ToString()))
        ' The postback ends on the chosen category's own list address.
        Assert.Equal("/id-" & katB & "/Reference-seznam.html", b.Url.AbsolutePath)
        Assert.Contains(refB, b.Html)
        Assert.DoesNotContain(refA, b.Html)
        Assert.Matches("<option value=""" & katB & """ selected=""selected"">", b.Html)
    End Sub

    <Fact>
    Public Sub NewReferenceIsSavedAndListedInItsCategory()
        Dim b As New Browser
        b.Login()
        Dim kat As Integer = NewCategory(b, Unique("Kat"))
        Dim heading As String = Unique("Dům")
        b.Get("/id-" & kat & "/Reference-seznam.html")
        b.Post("ctl00$cmdNovy")
        ' The new-reference button leads to the edit page with record id 0 in the chosen category.
        Assert.Equal("/zaznamid-" & kat & "-0/Reference-upravit.html", b.Url.AbsolutePath)
        Assert.Contains("nová reference", b.Html)
        b.Post("ctl00$cmdSave", Values("ctl00$txtNadpis", heading, "ctl00$txtKratkytext", "Krátce o domě", "ctl00$txtText", "<p>Dlouze</p>",
            "ctl00$ddFoto_umisteni", "3", "ctl00$chkZobrazit", Nothing, "ctl00$txtTitle", "Dům titulek", "ctl00$txtDescription", "Dům popis"))
        ' Saving returns to the list of the reference's category.
        Assert.Equal("/id-" & kat & "/Reference-seznam.html", b.Url.AbsolutePath)
        Assert.Contains("ShowNotify('Reference je uložená.', 5, 0);", b.Html)
        Dim id As Integer = RowId(b.Html, heading)
        Assert.NotEqual(0, id)
        ' The row shows the heading followed by a pointer cell holding the short text.
        Assert.Contains("<span class=""label label-red""> </span>&nbsp;" & heading & "</td><td class=""pointer"">Krátce o domě</td>", b.Html)

        b.Get("/zaznamid-" & kat & "-" & id & "/Reference-upravit.html")
        Dim f = b.Fields()
        Assert.Equal(heading, f("ctl00$txtNadpis"))
        Assert.Equal("Krátce o domě", f("ctl00$txtKratkytext"))
        Assert.Equal("<p>Dlouze</p>", f("ctl00$txtText"))
        Assert.Equal("3", f("ctl00$ddFoto_umisteni"))
        Assert.False(f.ContainsKey("ctl00$chkZobrazit"))
        Assert.Equal("Dům titulek", f("ctl00$txtTitle"))
        ' The link is derived from the heading: "ů" becomes "u" and spaces become hyphens, so "Dům
        ' x" turns into "Dum-x".
        Assert.Equal(heading.Replace("ů", "u").Replace(" ", "-"), f("ctl00$txtLink"))
        Assert.Equal("Dům popis", f("ctl00$txtDescription"))
    End Sub

    <Fact>
    Public Sub LongHeadingIsCutInPageTitle()
        Dim b As New Browser
        b.Login()
        Dim kat As Integer = NewCategory(b, Unique("Kat"))
        ' The heading is 39 fixed characters plus 6 from a Guid, 45 in all, and the Guid suffix
        ' keeps it unique.
        Dim heading As String = "Rodinný dům ve Zlíně s velkou zahradou " & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim id As Integer = NewReference(b, kat, heading)
        b.Get("/zaznamid-" & kat & "-" & id & "/Reference-upravit.html")
        ' The page title keeps the first 29 characters, "Rodinný dům ve Zlíně s velkou", then
        ' "...". The form field below still holds the full text.
        Assert.Contains("<h1>" & heading.Substring(0, 29) & "...<small>", b.Html)
        Assert.Equal(heading, b.Fields()("ctl00$txtNadpis"))
    End Sub

    <Fact>
    Public Sub ReferenceMainPhotoIsUploadedAndDeleted()
        Dim b As New Browser
        b.Login()
        Dim kat As Integer = NewCategory(b, Unique("Kat"))
        Dim id As Integer = NewReference(b, kat, Unique("Foto"))
        b.Get("/zaznamid-" & kat & "-" & id & "/Reference-upravit.html")
        b.Post("", Nothing, Upload("ctl00$cmdFoto1", "Hlavni foto.png"))
        Assert.Equal("/zaznamid-" & kat & "-" & id & "/Reference-upravit.html", b.Url.AbsolutePath)
        ' The main photo lives under kat/id/Nahled. The page shows the Nahled2 size while the
        ' check on disk looks for Nahled1.
        Assert.Contains("<img src=""http://localhost:17330/Foto/Projekty/" & kat & "/" & id & "/Nahled/v1/Nahled2/Hlavni-foto.png""", b.Html)
        Assert.True(File.Exists(Folder(kat, id, "Nahled", "v1", "Nahled1", "Hlavni-foto.png")))
        Assert.DoesNotContain("name=""ctl00$cmdFoto1""", b.Html)

        WaitForFilesToAge()
        b.Post("", Values("__EVENTTARGET", "ctl00$cmdFoto1Delete"))
        Assert.DoesNotContain("/Nahled/v1/", b.Html)
        Assert.Contains("name=""ctl00$cmdFoto1""", b.Html)
        ' Deleting the main photo removes its whole Nahled folder.
        Assert.False(Directory.Exists(Folder(kat, id, "Nahled")))

        ' Two files chosen at once: the second replaces the first, each in its own version folder.
        b.Post("", Nothing, Upload("ctl00$cmdFoto1", "prvni.png", "druha.png"))
        ' The version count goes on from the deleted v1: prvni.png lands in v2 and druha.png in
        ' v3, and only v3 is shown.
        Assert.Contains("/Foto/Projekty/" & kat & "/" & id & "/Nahled/v3/Nahled2/druha.png""", b.Html)
        Assert.True(File.Exists(Folder(kat, id, "Nahled", "v2", "Nahled1", "prvni.png")))
    End Sub

    ' A photo uploaded after a reorder goes after the others: its sort is the reference's highest
    ' plus one.
    <Fact>
    Public Sub GalleryPhotosUploadedAndReordered_NextUploadGoesLast()
        Dim b As New Browser
        b.Login()
        Dim kat As Integer = NewCategory(b, Unique("Kat"))
        Dim id As Integer = NewReference(b, kat, Unique("Galerie"))
        Dim address As String = "/zaznamid-" & kat & "-" & id & "/Reference-upravit.html"
        b.Get(address)
        ' An empty gallery shows this message instead of a list.
        Assert.Contains("Není nalezená žádná fotografie.", b.Html)
        b.Post("", Nothing, Upload("ctl00$cmdFoto", "a.png", "b.png", "c.png"))
        Assert.Equal(address, b.Url.AbsolutePath)
        ' RowIds over "li" gives the gallery's photo ids in page order.
        Dim ids As List(Of Integer) = RowIds(b.Html, "li")
        Assert.Equal(3, ids.Count)
        For Each p In ids
            ' Each photo has its own folder kat/id/photoId; the check does not assume which file
            ' got which id.
            Assert.True(File.Exists(Folder(kat, id, p, "v1", "Nahled3", "a.png")) OrElse File.Exists(Folder(kat, id, p, "v1", "Nahled3", "b.png")) OrElse File.Exists(Folder(kat, id, p, "v1", "Nahled3", "c.png")))
        Next
        Assert.Contains("SortUL();", b.Html)

        ' Moves the last photo to the front, giving the order ids(2), ids(0), ids(1).
        b.Reorder("sort" & ids(2), "sort" & ids(0), "sort" & ids(1))
        b.Get(address)
        Assert.Equal({ids(2), ids(0), ids(1)}, RowIds(b.Html, "li").ToArray())

        b.Post("", Nothing, Upload("ctl00$cmdFoto", "d.png"))
        Dim after As List(Of Integer) = RowIds(b.Html, "li")
        ' The new photo's id is not checked by value, only that the three reordered ones still
        ' come first.
        Assert.Equal(4, after.Count)
        Assert.Equal({ids(2), ids(0), ids(1)}, after.Take(3).ToArray())
    End Sub

    <Fact>
    Public Sub GalleryPhotoIsEditedReplacedAndDeleted()
        Dim b As New Browser
        b.Login()
        Dim kat As Integer = NewCategory(b, Unique("Kat"))
        ' The heading contains "&", so the breadcrumb check below expects it HTML-encoded as
        ' &amp;.
        Dim heading As String = Unique("Dům & zahrada")
        Dim id As Integer = NewReference(b, kat, heading)
        b.Get("/zaznamid-" & kat & "-" & id & "/Reference-upravit.html")
        b.Post("", Nothing, Upload("ctl00$cmdFoto", "prvni.png"))
        Dim photo As Integer = RowIds(b.Html, "li").Single()
        ' The photo's edit address carries the category, the reference and the photo id.
        Dim edit As String = "/strankaid-" & kat & "-" & id & "-" & photo & "/Reference-foto-upravit.html"
        Assert.Contains("<a href=""" & edit & """>Upravit</a>", b.Html)

        b.Get(edit)
        Assert.Contains("/v1/Nahled3/prvni.png""", b.Html)
        ' The breadcrumb shows the reference's heading as text.
        Assert.Contains(">" & heading.Replace("&", "&amp;") & "</a>➞ Upravit fotografii", b.Html)
        ' Saving the photo's description and placement returns to the reference's edit page.
        b.Post("ctl00$cmdSave", Values("ctl00$txtPopis", "Pohled z ulice", "ctl00$ddFoto_umisteni", "5"))
        Assert.Equal("/zaznamid-" & kat & "-" & id & "/Reference-upravit.html", b.Url.AbsolutePath)
        Assert.Contains("<div class=""popis"">Pohled z ulice</div>", b.Html)

        ' Replacing: the photo is deleted, then another one is chosen.
        b.Get(edit)
        Assert.Equal("Pohled z ulice", b.Fields()("ctl00$txtPopis"))
        Assert.Equal("5", b.Fields()("ctl00$ddFoto_umisteni"))
        WaitForFilesToAge()
        ' Deleting on the photo's edit page keeps the gallery row, so the next upload refills the
        ' same photo id.
        b.Post("", Values("__EVENTTARGET", "ctl00$cmdFotoDelete"))
        Assert.DoesNotContain("prvni.png", b.Html)
        b.Post("", Nothing, Upload("ctl00$cmdFoto", "druha.png"))
        Assert.Equal(edit, b.Url.AbsolutePath)
        ' The refilled photo goes on to v2 after the deleted v1, and the description saved earlier
        ' is kept.
        Assert.Contains("/Foto/Projekty/" & kat & "/" & id & "/" & photo & "/v2/Nahled3/druha.png""", b.Html)
        Assert.True(File.Exists(Folder(kat, id, photo, "v2", "Nahled1", "druha.png")))
        Assert.Equal("Pohled z ulice", b.Fields()("ctl00$txtPopis"))

        ' Removes the gallery row itself, unlike the photo-only delete on the edit page.
        Dim delete As String = "/strankaid-" & kat & "-" & id & "-" & photo & "/Reference-foto-odstranit.html"
        b.Get("/zaznamid-" & kat & "-" & id & "/Reference-upravit.html")
        ' The reference page passes this address, quoted, to its delete confirmation.
        Assert.Contains("'" & delete & "'", b.Html)
        WaitForFilesToAge()
        b.Get(delete)
        Assert.Equal("/zaznamid-" & kat & "-" & id & "/Reference-upravit.html", b.Url.AbsolutePath)
        Assert.Contains("ShowNotify('Fotografie je odstraněná.', 5, 0);", b.Html)
        Assert.Empty(RowIds(b.Html, "li"))
        ' The photo's whole folder goes with the row.
        Assert.False(Directory.Exists(Folder(kat, id, photo)))
    End Sub

    <Fact>
    Public Sub ReferenceIsDeleted()
        Dim b As New Browser
        b.Login()
        Dim kat As Integer = NewCategory(b, Unique("Kat"))
        Dim heading As String = Unique("Smazat")
        Dim id As Integer = NewReference(b, kat, heading)
        ' The last NewReference left the browser on the category's list, which already holds this
        ' reference's confirm call.
        Dim address As String = "/zaznamid-" & kat & "-" & id & "/Reference-odstranit.html"
        Assert.Contains("ConfirmDelete('Odstranit referenci', 'Opravdu chcete odstranit referenci?','" & address & "','','')", b.Html)
        b.Get(address)
        Assert.Equal("/id-" & kat & "/Reference-seznam.html", b.Url.AbsolutePath)
        Assert.Contains("ShowNotify('Reference je odstraněná.', 5, 0);", b.Html)
        Assert.Equal(0, RowId(b.Html, heading))
        ' The reference's address row goes with it.
        Assert.Equal(0L, _Site.Sql("SELECT count(*) FROM ""nastaveni.adresy"" WHERE strankaid = 200 AND zaznamid = $p0", id))
    End Sub

    ' The sort postback does not redirect; the combo, filled on every load, must not list its
    ' categories twice in that response.
    <Fact>
    Public Sub ReferencesReorderedByDragging_KeepTheOrder()
        Dim b As New Browser
        b.Login()
        Dim kat As Integer = NewCategory(b, Unique("Kat"))
        Dim a As Integer = NewReference(b, kat, Unique("A"))
        Dim c As Integer = NewReference(b, kat, Unique("B"))
        Dim d As Integer = NewReference(b, kat, Unique("C"))
        Assert.Contains("SortTable();", b.Html)
        b.Reorder("sort" & d, "sort" & a, "sort" & c)
        Assert.Single(Regex.Matches(b.Html, "<option value=""" & kat & """"))
        b.Get("/id-" & kat & "/Reference-seznam.html")
        ' Every row in this category's list is one of the three new references, so the whole list
        ' is compared, unlike the category test above.
        Assert.Equal({d, a, c}, RowIds(b.Html, "tr").ToArray())
    End Sub

End Class
