''' <summary>
''' Holds the admin page addresses and persists friendly URLs for records. GetLink maps a top-menu
''' value to its list page, and the global selection fields record the active menu items. SaveLink
''' and LoadLink handle one row of [nastaveni].[adresy] per page, record and language with rocnikid
''' 0. SaveLinkRocnik and LoadLinkRocnik key the row by page, rocnikid and language instead. Both
''' save functions make the address unique across the whole table with a counter suffix.
''' </summary>
Module Links


#Region "Links"

    ' 1. top menu
    Public Const gadrUvodniStrana = "/Uvodni-strana.html"

    ' 2. submenu
    Public Const gadrUvodniStrana_slider = "/Uvodni-strana-slider.html"
    ''' <summary>
    ''' Addresses are relative to the admin root; Init prefixes gadrPrihlasit with
    ''' _PathAdminRelative in the same way.
    ''' </summary>
    Public Const gadrUvodniStrana_slider_upravit = "/Uvodni-strana-slider-upravit.html"
    Public Const gadrUvodniStrana_slider_odstranit = "/Uvodni-strana-slider-odstranit.html"

    ' 1. top menu
    Public Const gadrAktuality = "/Aktuality-seznam.html"
    Public Const gadrAktuality_upravit = "/Aktuality-upravit.html"
    Public Const gadrAktuality_odstranit = "/Aktuality-odstranit.html"
    Public Const gadrAktuality_foto_upravit = "/Aktuality-foto-upravit.html"
    Public Const gadrAktuality_foto_odstranit = "/Aktuality-foto-odstranit.html"

    ' 1. top menu
    Public Const gadrProjekty_kategorie_seznam = "/Reference-kategorie-seznam.html"
    Public Const gadrProjekty_kategorie_upravit = "/Reference-kategorie-upravit.html"
    Public Const gadrProjekty_kategorie_odstranit = "/Reference-kategorie-odstranit.html"

    ' 2. submenu
    Public Const gadrProjekty_seznam = "/Reference-seznam.html"
    Public Const gadrProjekt_upravit = "/Reference-upravit.html"
    Public Const gadrProjekt_foto_upravit = "/Reference-foto-upravit.html"
    Public Const gadrProjekt_foto_odstranit = "/Reference-foto-odstranit.html"
    Public Const gadrProjekt_odstranit = "/Reference-odstranit.html"

    ' 1. top menu
    Public Const gadrSluzby = "/Sluzby-seznam.html"
    Public Const gadrSluzby_upravit = "/Sluzby-upravit.html"
    Public Const gadrSluzby_odstranit = "/Sluzby-odstranit.html"

    ' 1. top menu
    Public Const gadrOnas = "/Onas-seznam.html"
    Public Const gadrOnas_upravit = "/Onas-upravit.html"
    Public Const gadrOnas_odstranit = "/Onas-odstranit.html"

    ' 2. submenu
    Public Const gadrKontakt = "/Kontakt.html"
    Public Const gadrLide_seznam = "/Lide-seznam.html"
    Public Const gadrLide_nadpis_upravit = "/Lide-nadpis-upravit.html"
    Public Const gadrLide_podnadpis_upravit = "/Lide-podnadpis-upravit.html"
    Public Const gadrLide_upravit = "/Lide-upravit.html"
    Public Const gadrLide_odstranit = "/Lide-odstranit.html"

    ' 1. top menu
    Public Const gadrNastaveni = "/Nastaveni.html"

#End Region

#Region "Top menu (1.) - Vyhledat"

    ''' <summary>
    ''' Members start at 1, so a default-initialized variable of these enums (0) matches no named
    ''' member.
    ''' </summary>
    Public Enum _Stranka_Typ

        Zakladni = 1

    End Enum
    Public Enum _Stranka_Zakladni_Bloky
        Zakladni = 1
        Fotografie = 2
        Soubory = 3
    End Enum

#End Region

#Region "Top menu"

    ''' <summary>
    ''' Nastaveni is 9, so the numbering skips 7 and 8; code comparing these values cannot assume a
    ''' continuous range.
    ''' </summary>
    Public Enum _TopMenu
        UvodniStrana = 1
        Aktuality = 2
        Projekty = 3
        Sluzby = 4
        Onas = 5
        Kontakt = 6
        Nastaveni = 9
    End Enum

    ''' <summary>
    ''' A module field is shared by every request in the process, so this selection is not per user;
    ''' it starts as 0, which is no named member.
    ''' </summary>
    Public gTopMenuSelected As _TopMenu

    ''' <summary>
    ''' Each top-menu item maps to its list page. Any other value, including the default 0, falls
    ''' through to "".
    ''' </summary>
    Public Function GetLink(ByVal sTopMenu As _TopMenu) As String

        If sTopMenu = _TopMenu.UvodniStrana Then Return gadrUvodniStrana
        If sTopMenu = _TopMenu.Aktuality Then Return gadrAktuality
        If sTopMenu = _TopMenu.Projekty Then Return gadrProjekty_seznam
        If sTopMenu = _TopMenu.Sluzby Then Return gadrSluzby
        If sTopMenu = _TopMenu.Onas Then Return gadrOnas
        If sTopMenu = _TopMenu.Kontakt Then Return gadrKontakt
        If sTopMenu = _TopMenu.Nastaveni Then Return gadrNastaveni

        Return ""

    End Function

#End Region

#Region "SubMenu"

    ''' <summary>
    ''' Values are grouped by section with gaps (1–2, 5–6, 10–11); 0 matches no member.
    ''' </summary>
    Public Enum _SubMenu
        UvodniStrana_Zaznam = 1
        UvodniStrana_Slider = 2

        Projekty_zaznamy = 5
        Projekty_roky = 6

        Kontakt_kontaktni_udaje = 10
        Kontakt_lide = 11
    End Enum

    ''' <summary>
    ''' Shared across all requests, like gTopMenuSelected.
    ''' </summary>
    Public gSubMenuSelected As _SubMenu

#End Region

#Region "Load and Save Link"

    ''' <summary>
    ''' Saves the friendly address of one record (page, record, rocnikid 0, current language) and
    ''' returns the address actually stored. The slug first goes through doc.OdstranitDiakritiku
    ''' with "-". A counter suffix then makes it unique, and the row is inserted or updated.
    ''' </summary>
    Public Function SaveLink(ByVal iStrankaID As Integer, ByVal iZaznamID As Integer, ByVal sTitle As String, ByVal sLink As String, Optional ByVal sTopMenuText As String = "", Optional ByVal sDescription As String = "", Optional ByVal sH1 As String = "") As String
        Dim sFinalLink As String
        Dim doc As New ZenvoTix.Document

        sLink = doc.OdstranitDiakritiku(sLink, "-")

        Dim dtAdresa As DataTable
        Dim iPocitadlo As Int16 = 1
        Dim sNovyLink As String = sLink

        ' Finds this record's existing row; only its first row is used, and its shortid keeps the
        ' record's own address out of the collision check.
        dtAdresa = DB.ExecuteSelectCommand("SELECT * FROM [nastaveni].[adresy] WHERE strankaid = '" & iStrankaID & "' AND zaznamid = '" & iZaznamID & "' AND rocnikid = 0 AND lang = '" & Replace(Properties._Language, "'", "''") & "'", "")
        ' Tries the base slug, then slug-1, slug-2 and so on, until no other row holds the
        ' candidate. For example, if "novinky" and "novinky-1" belong to other rows, the loop ends
        ' with "novinky-2". The check has no strankaid or lang condition.
        Do While True
            Dim dtShoda As DataTable
            If dtAdresa.Rows.Count > 0 Then
                ' Excluding the own shortid lets a re-save keep its current address instead of
                ' being moved to a suffixed one.
                dtShoda = DB.ExecuteSelectCommand("SELECT * FROM [nastaveni].[adresy] WHERE adresa = '" & Replace(sNovyLink, "'", "''") & "' AND shortid <> " & dtAdresa.Rows(0).Item("shortid"), "")
            Else
                dtShoda = DB.ExecuteSelectCommand("SELECT * FROM [nastaveni].[adresy] WHERE adresa = '" & Replace(sNovyLink, "'", "''") & "'", "")
            End If

            If dtShoda.Rows.Count = 0 Then
                sFinalLink = sNovyLink
                Exit Do
            End If

            ' Each suffix is appended to the base slug, so they never stack: novinky-1 is followed
            ' by novinky-2, not novinky-1-1.
            sNovyLink = sLink & "-" & iPocitadlo
            iPocitadlo += 1
        Loop

        ' Title, address and menu text go through Docs._PrevestTextNaBezpecny, while h1,
        ' description and language only get single quotes doubled inline.
        sTitle = Docs._PrevestTextNaBezpecny(sTitle)
        sLink = Docs._PrevestTextNaBezpecny(sFinalLink)
        sTopMenuText = Docs._PrevestTextNaBezpecny(sTopMenuText)

        ' Insert or update is decided by the lookup made before the loop. An update rewrites every
        ' stored field of that row, including the address, by shortid.
        If dtAdresa.Rows.Count = 0 Then
            DB.ExecuteCommand("INSERT INTO [nastaveni].[adresy] (strankaid, zaznamid, titulek, adresa, hornimenu, h1, description, lang) VALUES (" & iStrankaID & ", " & iZaznamID & ", '" & sTitle & "', '" & sLink & "', '" & sTopMenuText & "', '" & Replace(sH1, "'", "''") & "', '" & Replace(sDescription, "'", "''") & "', '" & Replace(Properties._Language, "'", "''") & "')", "")
        Else
            DB.ExecuteCommand("UPDATE [nastaveni].[adresy] SET titulek = '" & sTitle & "', hornimenu = '" & sTopMenuText & "', h1 = '" & Replace(sH1, "'", "''") & "', description = '" & Replace(sDescription, "'", "''") & "', adresa = '" & sLink & "' WHERE shortid = " & dtAdresa.Rows(0).Item("shortid"), "")
        End If
        ' Returns the converted address, which is the form written to the table.
        SaveLink = sLink
    End Function

    ''' <summary>
    ''' Same scheme as SaveLink, but the row is keyed by page, rocnikid and language. The lookup has
    ''' no zaznamid condition, and a new row gets zaznamid 0.
    ''' </summary>
    Public Function SaveLinkRocnik(ByVal iStrankaID As Integer, ByVal iZaznamID As Integer, ByVal iRocnikID As Integer, ByVal sTitle As String, ByVal sLink As String, Optional ByVal sTopMenuText As String = "", Optional ByVal sDescription As String = "", Optional ByVal sH1 As String = "") As String
        Dim sFinalLink As String


        Dim doc As New ZenvoTix.Document
        sLink = doc.OdstranitDiakritiku(sLink, "-")

        Dim dtAdresa As DataTable
        Dim iPocitadlo As Int16 = 1
        Dim sNovyLink As String = sLink

        ' Called with rocnikid 0, this lookup matches the rocnikid-0 rows that SaveLink writes for
        ' the same page and language.
        dtAdresa = DB.ExecuteSelectCommand("SELECT * FROM [nastaveni].[adresy] WHERE strankaid = '" & iStrankaID & "' AND rocnikid = '" & iRocnikID & "' AND lang = '" & Replace(Properties._Language, "'", "''") & "'", "")
        Do While True
            Dim dtShoda As DataTable
            If dtAdresa.Rows.Count > 0 Then
                dtShoda = DB.ExecuteSelectCommand("SELECT * FROM [nastaveni].[adresy] WHERE adresa = '" & Replace(sNovyLink, "'", "''") & "' AND shortid <> " & dtAdresa.Rows(0).Item("shortid"), "")
            Else
                dtShoda = DB.ExecuteSelectCommand("SELECT * FROM [nastaveni].[adresy] WHERE adresa = '" & Replace(sNovyLink, "'", "''") & "'", "")
            End If

            If dtShoda.Rows.Count = 0 Then
                sFinalLink = sNovyLink
                Exit Do
            End If

            sNovyLink = sLink & "-" & iPocitadlo
            iPocitadlo += 1
        Loop

        sTitle = Docs._PrevestTextNaBezpecny(sTitle)
        sLink = Docs._PrevestTextNaBezpecny(sFinalLink)
        sTopMenuText = Docs._PrevestTextNaBezpecny(sTopMenuText)

        If dtAdresa.Rows.Count = 0 Then
            DB.ExecuteCommand("INSERT INTO [nastaveni].[adresy] (strankaid, zaznamid, rocnikid, titulek, adresa, hornimenu, h1, description, lang) VALUES (" & iStrankaID & ", 0, " & iRocnikID & ", '" & sTitle & "', '" & sLink & "', '" & sTopMenuText & "', '" & Replace(sH1, "'", "''") & "', '" & Replace(sDescription, "'", "''") & "', '" & Replace(Properties._Language, "'", "''") & "')", "")
        Else
            DB.ExecuteCommand("UPDATE [nastaveni].[adresy] SET titulek = '" & sTitle & "', hornimenu = '" & sTopMenuText & "', h1 = '" & Replace(sH1, "'", "''") & "', description = '" & Replace(sDescription, "'", "''") & "', adresa = '" & sLink & "' WHERE shortid = " & dtAdresa.Rows(0).Item("shortid"), "")
        End If

        SaveLinkRocnik = sLink
    End Function

    ''' <summary>
    ''' Reads the row SaveLinkRocnik writes, matching page, rocnikid and language. With no row, the
    ''' ByRef arguments keep the caller's values.
    ''' </summary>
    Public Sub LoadLinkRocnik(ByVal iStrankaID As Integer, ByVal iZaznamID As Integer, ByVal iRocnikID As Integer, ByRef sTitle As String, ByRef sLink As String, Optional ByRef sTopMenuText As String = "", Optional ByRef sDescription As String = "", Optional ByRef sH1 As String = "")
        Dim dtAdresa As DataTable = DB.ExecuteSelectCommand("SELECT * FROM [nastaveni].[adresy] WHERE strankaid = '" & iStrankaID & "' AND rocnikid = '" & iRocnikID & "' AND lang = '" & Replace(Properties._Language, "'", "''") & "'", "")
        If dtAdresa.Rows.Count = 0 Then Exit Sub

        ' Only the first matching row is read, each column converted implicitly to String.
        sTitle = dtAdresa.Rows(0).Item("titulek")
        sLink = dtAdresa.Rows(0).Item("adresa")
        sTopMenuText = dtAdresa.Rows(0).Item("hornimenu")
        sDescription = dtAdresa.Rows(0).Item("description")
        sH1 = dtAdresa.Rows(0).Item("h1")
    End Sub

    ''' <summary>
    ''' Counterpart of SaveLink: matches page, record, rocnikid 0 and language, and leaves the ByRef
    ''' arguments untouched when nothing is stored.
    ''' </summary>
    Public Sub LoadLink(ByVal iStrankaID As Integer, ByVal iZaznamID As Integer, ByRef sTitle As String, ByRef sLink As String, Optional ByRef sTopMenuText As String = "", Optional ByRef sDescription As String = "", Optional ByRef sH1 As String = "")
        Dim dtAdresa As DataTable = DB.ExecuteSelectCommand("SELECT * FROM [nastaveni].[adresy] WHERE strankaid = '" & iStrankaID & "' AND zaznamid = '" & iZaznamID & "' AND rocnikid = 0 AND lang = '" & Replace(Properties._Language, "'", "''") & "'", "")
        If dtAdresa.Rows.Count = 0 Then Exit Sub

        sTitle = dtAdresa.Rows(0).Item("titulek")
        sLink = dtAdresa.Rows(0).Item("adresa")
        sTopMenuText = dtAdresa.Rows(0).Item("hornimenu")
        sDescription = dtAdresa.Rows(0).Item("description")
        sH1 = dtAdresa.Rows(0).Item("h1")
    End Sub

#End Region


End Module
