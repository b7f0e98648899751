' Routes every request that reaches this page by its raw URL to one content control or to a
' redirect. Page_Load runs Admin.Init.Initialize, shows any pending _NotifyText once, then calls
' DetectPage. DetectPage tries each section handler in a fixed order and passes one ByRef flag
' through them, so the first handler that recognises the URL stops the rest. A matching handler
' loads a user control or page class into phContent, records menu entries in gTopMenuSelected and
' gSubMenuSelected, and sets the heading through cTitle. Delete and logout URLs redirect instead,
' and anything unmatched ends at /Uvodni-strana.html.
Imports System.Web.UI

Public Class _Default
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Called on every load, postbacks included, before the notification check and the routing.
        Call Admin.Init.Initialize()
        ' _NotifyText holds a pending message. It becomes a ShowNotify call queued on the ajax
        ' control's response scripts and is then cleared, so each message appears on one response
        ' only. The text is placed between single quotes, so a value of Saved becomes
        ' ShowNotify('Saved', 5, 0);.
        If _NotifyText <> "" Then
            ajax.ResponseScripts.Add("ShowNotify('" & _NotifyText & "', 5, 0);")
            _NotifyText = ""
        End If
        DetectPage()
    End Sub

    ''' <summary>
    ''' Handlers run in the order listed, each with the same URL and the shared flag, and once one
    ''' sets bAdresaNalezena the later If checks skip their calls. Redirect branches don't set the
    ''' flag, because the one-argument Response.Redirect ends the request by throwing
    ''' ThreadAbortException, so no code after it runs. For example, /Sluzby-upravit.html?id=3 falls
    ''' through Uvodni_strana, Aktuality and Projekty and is claimed by Sluzby.
    ''' </summary>
    Sub DetectPage()
        ' RawUrl includes the query string. Exact comparisons below therefore fail whenever one is
        ' present, while Contains checks still match anywhere in the string. For example,
        ' /Aktuality-seznam.html?p=2 misses the list branch, no handler claims it, and it is
        ' redirected to /Uvodni-strana.html.
        Dim sURL As String = Request.RawUrl
        Dim bAdresaNalezena As Boolean = False
        cHeader._Titulek("")
        If bAdresaNalezena = False Then Call Uvodni_strana(sURL, bAdresaNalezena)
        If bAdresaNalezena = False Then Call Aktuality(sURL, bAdresaNalezena)
        If bAdresaNalezena = False Then Call Projekty(sURL, bAdresaNalezena)
        If bAdresaNalezena = False Then Call Sluzby(sURL, bAdresaNalezena)
        If bAdresaNalezena = False Then Call Onas(sURL, bAdresaNalezena)
        If bAdresaNalezena = False Then Call Kontakt(sURL, bAdresaNalezena)
        If bAdresaNalezena = False Then Call Nastaveni(sURL, bAdresaNalezena)
        If bAdresaNalezena = False Then Call Systemove_adresy(sURL, bAdresaNalezena)
        ' Reached only when no handler matched and none redirected. The target is itself an exact
        ' match in Uvodni_strana, so the redirected request is served rather than redirected
        ' again.
        If bAdresaNalezena = False Then Response.Redirect("/Uvodni-strana.html")
    End Sub

    ''' <summary>
    ''' The two list URLs must match exactly, while the edit and delete URLs are found by substring,
    ''' so those still match with a query string attached.
    ''' </summary>
    Sub Uvodni_strana(sURL As String, ByRef bAdresaNalezena As Boolean)
        If sURL = "/Uvodni-strana.html" Then
            gTopMenuSelected = _TopMenu.UvodniStrana
            gSubMenuSelected = _SubMenu.UvodniStrana_Zaznam
            Dim cStrana As UvodniStrana_Zaznam = LoadControl("~\Pages\Uvodni-strana\Zaznam.ascx")
            ' DefaultButton takes the save button's UniqueID, so pressing Enter in the form
            ' submits it. The slider list branch below leaves it unset.
            frmMain.DefaultButton = "ctl00$cmdSave"
            phContent.Controls.Add(cStrana)
            cTitle._Nadpis("Úvodní strana")
            bAdresaNalezena = True
        ElseIf sURL = "/Uvodni-strana-slider.html" Then
            gTopMenuSelected = _TopMenu.UvodniStrana
            gSubMenuSelected = _SubMenu.UvodniStrana_Slider
            Dim cSeznam As UvodniStrana_Slider_Seznam = LoadControl("~\Pages\Uvodni-strana\Slider.ascx")
            phContent.Controls.Add(cSeznam)
            cTitle._Nadpis("Úvodní strana")
            cTitle._Podnadpis("Slider")
            bAdresaNalezena = True
        ElseIf sURL.Contains("/Uvodni-strana-slider-upravit.html") Then
            gTopMenuSelected = _TopMenu.UvodniStrana
            gSubMenuSelected = _SubMenu.UvodniStrana_Slider
            Dim cStrana As UvodniStrana_Slider_Upravit = LoadControl("~\Pages\Uvodni-strana\Slider-upravit.ascx")
            ' Edit controls receive cTitle and set their own heading, which is why this branch,
            ' unlike the list branches, makes no _Nadpis call.
            cStrana.cTitle = cTitle
            frmMain.DefaultButton = "ctl00$cmdSave"
            phContent.Controls.Add(cStrana)
            bAdresaNalezena = True
        ElseIf sURL.Contains("/Uvodni-strana-slider-odstranit.html") Then
            ' The id from the query string is copied onto the .aspx page that performs the delete.
            ' A missing id is Nothing, which VB concatenates as an empty string, giving ?id=.
            Response.Redirect("/Pages/Uvodni-strana/Slider-odstranit.aspx?id=" & Request.QueryString("id"))
        End If
    End Sub

    ''' <summary>
    ''' No branch here assigns gSubMenuSelected, so it keeps whatever value it already held.
    ''' </summary>
    Sub Aktuality(sURL As String, ByRef bAdresaNalezena As Boolean)
        If sURL = "/Aktuality-seznam.html" Then
            gTopMenuSelected = _TopMenu.Aktuality
            Dim cSeznam As Aktuality_Seznam = LoadControl("~\Pages\Aktuality\Seznam.ascx")
            phContent.Controls.Add(cSeznam)
            cTitle._Nadpis("Aktuality")
            bAdresaNalezena = True
            frmMain.DefaultButton = "ctl00$cmdSave"
        ElseIf sURL.Contains("/Aktuality-upravit.html") Then
            gTopMenuSelected = _TopMenu.Aktuality
            Dim cStrana As Aktuality_Upravit = LoadControl("~\Pages\Aktuality\Upravit.ascx")
            cStrana.cTitle = cTitle
            frmMain.DefaultButton = "ctl00$cmdSave"
            phContent.Controls.Add(cStrana)
            bAdresaNalezena = True
        ElseIf sURL.Contains("/Aktuality-foto-upravit.html") Then
            gTopMenuSelected = _TopMenu.Aktuality
            Dim cStrana As Aktuality_foto_upravit = LoadControl("~\Pages\Aktuality\Foto-upravit.ascx")
            cStrana.cTitle = cTitle
            frmMain.DefaultButton = "ctl00$cmdSave"
            phContent.Controls.Add(cStrana)
            bAdresaNalezena = True
        ElseIf sURL.Contains("/Aktuality-foto-odstranit.html") Then
            Response.Redirect("/Pages/Aktuality/Foto-odstranit.aspx?kat=" & Request.QueryString("kat") & "&id=" & Request.QueryString("id"))
        ElseIf sURL.Contains("/Aktuality-odstranit.html") Then
            Response.Redirect("/Pages/Aktuality/Odstranit.aspx?id=" & Request.QueryString("id"))
        End If
    End Sub

    ''' <summary>
    ''' The Reference list is matched with Contains, so it still opens with a query string attached,
    ''' whereas the category list further down needs an exact match. The substring tests don't
    ''' collide, since /Reference-kategorie-seznam.html does not contain /Reference-seznam.html.
    ''' </summary>
    Sub Projekty(sURL As String, ByRef bAdresaNalezena As Boolean)
        If sURL.Contains("/Reference-seznam.html") Then
            gTopMenuSelected = _TopMenu.Projekty
            gSubMenuSelected = _SubMenu.Projekty_zaznamy
            Dim cSeznam As Projekty_seznam = LoadControl("~\Pages\Projekty\Seznam.ascx")
            phContent.Controls.Add(cSeznam)
            cTitle._Nadpis("Reference")
            bAdresaNalezena = True
            frmMain.DefaultButton = "ctl00$cmdSave"
        ElseIf sURL.Contains("/Reference-upravit.html") Then
            gTopMenuSelected = _TopMenu.Projekty
            gSubMenuSelected = _SubMenu.Projekty_zaznamy
            Dim cStrana As Projekt_upravit = LoadControl("~\Pages\Projekty\Upravit.ascx")
            cStrana.cTitle = cTitle
            frmMain.DefaultButton = "ctl00$cmdSave"
            phContent.Controls.Add(cStrana)
            bAdresaNalezena = True
        ElseIf sURL.Contains("/Reference-foto-upravit.html") Then
            gTopMenuSelected = _TopMenu.Projekty
            gSubMenuSelected = _SubMenu.Projekty_zaznamy
            Dim cStrana As Projekty_foto_upravit = LoadControl("~\Pages\Projekty\Foto-upravit.ascx")
            cStrana.cTitle = cTitle
            frmMain.DefaultButton = "ctl00$cmdSave"
            phContent.Controls.Add(cStrana)
            bAdresaNalezena = True
        ElseIf sURL.Contains("/Reference-foto-odstranit.html") Then
            Response.Redirect("/Pages/Projekty/Foto-odstranit.aspx?strankaid=" & Request.QueryString("strankaid") & "&blokid=" & Request.QueryString("blokid") & "&id=" & Request.QueryString("id"))
        ElseIf sURL.Contains("/Reference-odstranit.html") Then
            Response.Redirect("/Pages/Projekty/Odstranit.aspx?kat=" & Request.QueryString("kat") & "&id=" & Request.QueryString("id"))
        ElseIf sURL = "/Reference-kategorie-seznam.html" Then
            gTopMenuSelected = _TopMenu.Projekty
            ' The category URLs select _SubMenu.Projekty_roky and load the Rocniky and Rocnik
            ' controls, while the record URLs above select Projekty_zaznamy.
            gSubMenuSelected = _SubMenu.Projekty_roky
            Dim cSeznam As Projekty_kategorie_seznam = LoadControl("~\Pages\Projekty\Rocniky-seznam.ascx")
            phContent.Controls.Add(cSeznam)
            cTitle._Nadpis("Reference - kategorie")
            bAdresaNalezena = True
        ElseIf sURL.Contains("/Reference-kategorie-upravit.html") Then
            gTopMenuSelected = _TopMenu.Projekty
            gSubMenuSelected = _SubMenu.Projekty_roky
            Dim cStrana As Projekty_rocnik_upravit = LoadControl("~\Pages\Projekty\Rocnik-upravit.ascx")
            cStrana.cTitle = cTitle
            frmMain.DefaultButton = "ctl00$cmdSave"
            phContent.Controls.Add(cStrana)
            bAdresaNalezena = True
        ElseIf sURL.Contains("/Reference-kategorie-odstranit.html") Then
            Response.Redirect("/Pages/Projekty/Rocnik-odstranit.aspx?id=" & Request.QueryString("id"))
        End If
    End Sub

    ''' <summary>
    ''' Follows the same pattern as Onas: an exact list URL, Contains for edit and delete, and only
    ''' the top menu entry set.
    ''' </summary>
    Sub Sluzby(sURL As String, ByRef bAdresaNalezena As Boolean)
        If sURL = "/Sluzby-seznam.html" Then
            gTopMenuSelected = _TopMenu.Sluzby
            Dim cSeznam As Sluzby_Seznam = LoadControl("~\Pages\Sluzby\Seznam.ascx")
            phContent.Controls.Add(cSeznam)
            cTitle._Nadpis("Služby")
            bAdresaNalezena = True
            frmMain.DefaultButton = "ctl00$cmdSave"
        ElseIf sURL.Contains("/Sluzby-upravit.html") Then
            gTopMenuSelected = _TopMenu.Sluzby
            Dim cStrana As Sluzby_Upravit = LoadControl("~\Pages\Sluzby\Upravit.ascx")
            cStrana.cTitle = cTitle
            frmMain.DefaultButton = "ctl00$cmdSave"
            phContent.Controls.Add(cStrana)
            bAdresaNalezena = True
        ElseIf sURL.Contains("/Sluzby-odstranit.html") Then
            Response.Redirect("/Pages/Sluzby/Odstranit.aspx?id=" & Request.QueryString("id"))
        End If
    End Sub

    Sub Onas(sURL As String, ByRef bAdresaNalezena As Boolean)
        If sURL = "/Onas-seznam.html" Then
            gTopMenuSelected = _TopMenu.Onas
            Dim cSeznam As Onas_Seznam = LoadControl("~\Pages\O-nas\Seznam.ascx")
            phContent.Controls.Add(cSeznam)
            cTitle._Nadpis("O nás")
            bAdresaNalezena = True
            frmMain.DefaultButton = "ctl00$cmdSave"
        ElseIf sURL.Contains("/Onas-upravit.html") Then
            gTopMenuSelected = _TopMenu.Onas
            Dim cStrana As Onas_Upravit = LoadControl("~\Pages\O-nas\Upravit.ascx")
            cStrana.cTitle = cTitle
            frmMain.DefaultButton = "ctl00$cmdSave"
            phContent.Controls.Add(cStrana)
            bAdresaNalezena = True
        ElseIf sURL.Contains("/Onas-odstranit.html") Then
            Response.Redirect("/Pages/O-nas/Odstranit.aspx?id=" & Request.QueryString("id"))
        End If
    End Sub

    ''' <summary>
    ''' The two exact list URLs are tested first. Only if neither matches does the nested block try
    ''' the substring tests for the Lide edit and delete URLs. Those Lide paths don't contain one
    ''' another, so their order inside the block doesn't change the outcome.
    ''' </summary>
    Sub Kontakt(sURL As String, ByRef bAdresaNalezena As Boolean)
        If sURL = "/Kontakt.html" Then
            gTopMenuSelected = _TopMenu.Kontakt
            gSubMenuSelected = _SubMenu.Kontakt_kontaktni_udaje
            Dim cSeznam As Kontakt_zaznam = LoadControl("~\Pages\Kontakt\Zaznam.ascx")
            phContent.Controls.Add(cSeznam)
            cTitle._Nadpis("Kontakt")
            bAdresaNalezena = True
            frmMain.DefaultButton = "ctl00$cmdSave"
        ElseIf sURL = "/Lide-seznam.html" Then
            gTopMenuSelected = _TopMenu.Kontakt
            gSubMenuSelected = _SubMenu.Kontakt_lide
            Dim cSeznam As Lide_seznam = LoadControl("~\Pages\Kontakt\Lide-seznam.ascx")
            phContent.Controls.Add(cSeznam)
            cTitle._Nadpis("Lidé")
            bAdresaNalezena = True
        Else
            If sURL.Contains("/Lide-upravit.html") Then
                gTopMenuSelected = _TopMenu.Kontakt
                gSubMenuSelected = _SubMenu.Kontakt_lide
                Dim cStrana As Lide_upravit = LoadControl("~\Pages\Kontakt\Lide-upravit.ascx")
                cStrana.cTitle = cTitle
                frmMain.DefaultButton = "ctl00$cmdSave"
                phContent.Controls.Add(cStrana)
                bAdresaNalezena = True
            ElseIf sURL.Contains("/Lide-nadpis-upravit.html") Then
                gTopMenuSelected = _TopMenu.Kontakt
                gSubMenuSelected = _SubMenu.Kontakt_lide
                Dim cStrana As Lide_nadpis_upravit = LoadControl("~\Pages\Kontakt\Lide-nadpis-upravit.ascx")
                cStrana.cTitle = cTitle
                frmMain.DefaultButton = "ctl00$cmdSave"
                phContent.Controls.Add(cStrana)
                bAdresaNalezena = True
            ElseIf sURL.Contains("/Lide-podnadpis-upravit.html") Then
                gTopMenuSelected = _TopMenu.Kontakt
                gSubMenuSelected = _SubMenu.Kontakt_lide
                Dim cStrana As Lide_podnadpis_upravit = LoadControl("~\Pages\Kontakt\Lide-podnadpis-upravit.ascx")
                cStrana.cTitle = cTitle
                frmMain.DefaultButton = "ctl00$cmdSave"
                phContent.Controls.Add(cStrana)
                bAdresaNalezena = True
            ElseIf sURL.Contains("/Lide-odstranit.html") Then
                Response.Redirect("/Pages/Kontakt/Lide-odstranit.aspx?id=" & Request.QueryString("id"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting gSubMenuSelected to Nothing keeps any sub-entry from an earlier assignment from
    ''' staying selected on this page.
    ''' </summary>
    Sub Nastaveni(sURL As String, ByRef bAdresaNalezena As Boolean)
        If sURL = "/Nastaveni.html" Then
            gTopMenuSelected = _TopMenu.Nastaveni
            gSubMenuSelected = Nothing
            Dim cStrana As Nastaveni = LoadControl("~\Pages\Nastaveni\Zaznam.ascx")
            frmMain.DefaultButton = "ctl00$cmdSave"
            phContent.Controls.Add(cStrana)
            cTitle._Nadpis("Nastavení")
            bAdresaNalezena = True
        End If
    End Sub

    ''' <summary>
    ''' Handles the remaining fixed URLs. Every branch except logout clears gTopMenuSelected, and
    ''' the logout branch clears the stored user fields before redirecting.
    ''' </summary>
    Sub Systemove_adresy(sURL As String, ByRef bAdresaNalezena As Boolean)
        If sURL = "/Zpravy.html" Then
            gTopMenuSelected = Nothing
            ' Messages and the user list are drawn into phContent by ZenvoTix classes instead of
            ' LoadControl, so DefaultButton is not set for them.
            Dim cSeznam As New ZenvoTix.PageZpravy
            cSeznam.Zobrazit(phContent)
            cTitle._Nadpis("Zprávy")
            bAdresaNalezena = True
        ElseIf sURL.Contains("/Nastaveni-Uzivatele.html") Then
            gTopMenuSelected = Nothing
            Dim cStrana As GlobalPage_UzivatelNastaveni = LoadControl("~\Globals\Pages\UzivatelNastaveni.ascx")
            ' The query string id is handed over unchanged as sID and is Nothing when the URL has
            ' none.
            cStrana.sID = Request.QueryString("id")
            phContent.Controls.Add(cStrana)
            cTitle._Nadpis("Nastavení uživatele")
            bAdresaNalezena = True
        ElseIf sURL = "/Seznam-Uzivatelu.html" Then
            gTopMenuSelected = Nothing
            Dim cStrana As New ZenvoTix.PageUzivatel
            cStrana.SeznamUzivatelu(phContent)
            cTitle._Nadpis("Seznam uživatelů")
            bAdresaNalezena = True
        ElseIf sURL.Contains("/Odstranit-Uzivatele.html") Then
            gTopMenuSelected = Nothing
            Dim cStrana As New ZenvoTix.PageUzivatel
            ' The page class performs the delete itself, given the id and phContent. Unlike the
            ' other branches here, this one sets no heading.
            cStrana.OdstranitUzivatele(Request.QueryString("id"), phContent)
            bAdresaNalezena = True
        ElseIf sURL = "/Odhlasit.html" Then
            ' The user fields must be emptied before Response.Redirect, because the redirect ends
            ' the request and no line after it would run.
            _UserID = ""
            _UserName = ""
            _UserRealName = ""
            Response.Redirect("/Prihlasit.html")
        End If
    End Sub

End Class
