''' <summary>
''' Shared constants and per-application, per-session and per-browser state for the admin pages. The
''' _Path* properties keep the installation's URLs and folders in application state; Init.Initialize
''' writes them and every user sees them. _UserID and _UserName are cookies sealed with the server's
''' machine key, each under its own cookie name as purpose. _UserRealName and _Language are stored
''' as plain cookie text. Administrator checks compare the client address with fixed lists, and the
''' notify and search texts live in the session.
''' </summary>
Public Module Properties

#Region "Texty"

    ''' <summary>
    ''' Fixed Czech status and empty-result messages.
    ''' </summary>
    Public Const gstrProbihaNacitaniStranky As String = "Probíhá načítání stránky..."
    Public Const gstrProbihaUkladaniZaznamu As String = "Probíhá ukládání záznamu..."
    Public Const gstrProbihaUkladaniStranky As String = "Probíhá ukládání stránky..."
    Public Const gstrProbihaUkladaniBloku As String = "Probíhá ukládání bloku..."
    Public Const gstrNeniNalezenyZadnyZaznam = "Není nalezený žádný záznam."
    Public Const gstrNeniNalezenyZadnaFotografie = "Není nalezena žádná fotografie."
    Public Const gstrZaznamJeOdstraneny = "Záznam je odstraněný."
    Public Const gstrFotografieJeOdstranena = "Fotografie je odstraněná."

    ' Cesty.
    Public Const gadrZpravy As String = "/Zpravy.html"
    Public Const gadrUzivatelSeznam As String = "/Seznam-Uzivatelu.html"
    Public Const gadrUzivatelNastaveni As String = "/Nastaveni-Uzivatele.html"
    Public Const gadrUzivatelOdstranit As String = "/Odstranit-Uzivatele.html"
    Public Const gadrOdhlasit As String = "/Odhlasit.html"
    Public Const gadrPrihlasit As String = "/Prihlasit.html"
    Public Const gadrVyhledat As String = "/Vyhledat.html"

#End Region

#Region "Cesty"

    ''' <summary>
    ''' Application state is one dictionary for the whole web application, so every session sees the
    ''' same value. Before Init.Initialize runs, the getter returns Nothing.
    ''' </summary>
    Public Property _Path() As String
        Get
            Return System.Web.HttpContext.Current.Application("_Path")
        End Get
        Set(ByVal Value As String)
            System.Web.HttpContext.Current.Application("_Path") = Value
        End Set
    End Property
    Public Property _PathAdmin() As String
        Get
            Return System.Web.HttpContext.Current.Application("_PathAdmin")
        End Get
        Set(ByVal Value As String)
            System.Web.HttpContext.Current.Application("_PathAdmin") = Value
        End Set
    End Property
    ''' <summary>
    ''' Header tests this URL for "localhost" to choose development stylesheets.
    ''' </summary>
    Public Property _PathAdminRelative() As String
        Get
            Return System.Web.HttpContext.Current.Application("_PathAdminRelative")
        End Get
        Set(ByVal Value As String)
            System.Web.HttpContext.Current.Application("_PathAdminRelative") = Value
        End Set
    End Property
    Public Property _PathFotoRelative() As String
        Get
            Return System.Web.HttpContext.Current.Application("_PathFotoRelative")
        End Get
        Set(ByVal Value As String)
            System.Web.HttpContext.Current.Application("_PathFotoRelative") = Value
        End Set
    End Property
    Public Property _PathFoto() As String
        Get
            Return System.Web.HttpContext.Current.Application("_PathFoto")
        End Get
        Set(ByVal Value As String)
            System.Web.HttpContext.Current.Application("_PathFoto") = Value
        End Set
    End Property

#End Region

#Region "Cookies MasterAdmin"

    ' Cookies, které nesou identitu uživatele, jsou chráněné klíčem serveru (machineKey), takže
    ' upravenou hodnotu OveritCookie odmítne výjimkou a getter vrátí "".
    Private Function PodepsatCookie(ByVal sHodnota As String, ByVal sNazev As String) As String
        ' Converts the value to UTF-8 bytes, seals them with MachineKey.Protect using the cookie
        ' name as purpose, and encodes the result as a URL-safe token. Because the purpose differs
        ' per cookie, a sealed _UserName value does not unprotect as _UserID.
        Return System.Web.HttpServerUtility.UrlTokenEncode(System.Web.Security.MachineKey.Protect(System.Text.Encoding.UTF8.GetBytes(sHodnota), sNazev))
    End Function
    Private Function OveritCookie(ByVal sHodnota As String, ByVal sNazev As String) As String
        ' Exact reverse of PodepsatCookie; the same purpose string must be passed or Unprotect
        ' fails.
        Return System.Text.Encoding.UTF8.GetString(System.Web.Security.MachineKey.Unprotect(System.Web.HttpServerUtility.UrlTokenDecode(sHodnota), sNazev))
    End Function

    Public Property _UserID() As String
        Get
            Try
                ' A missing request cookie causes an empty cookie to be added to the response
                ' before the read.
                If System.Web.HttpContext.Current.Request.Cookies("_UserID") Is Nothing Then
                    Dim aCookie As System.Web.HttpCookie
                    aCookie = New System.Web.HttpCookie("_UserID")
                    System.Web.HttpContext.Current.Response.Cookies.Add(aCookie)
                End If
                ' The "" that results from any failure here is what Init.Initialize treats as no
                ' logged-in user.
                Return OveritCookie(System.Web.HttpContext.Current.Request.Cookies("_UserID").Value, "_UserID")
            Catch ex As Exception
                Return ""
            End Try
        End Get
        Set(ByVal Value As String)
            ' Each assignment resets the expiry to 30 days from now, so the cookie lasts 30 days
            ' after the last write, not the first.
            If System.Web.HttpContext.Current.Request.Cookies("_UserID") Is Nothing Then
                Dim aCookie As System.Web.HttpCookie
                aCookie = New System.Web.HttpCookie("_UserID")
                System.Web.HttpContext.Current.Response.Cookies.Add(aCookie)
            End If
            System.Web.HttpContext.Current.Response.Cookies("_UserID").Expires = Now.AddDays(30)
            System.Web.HttpContext.Current.Response.Cookies("_UserID").Value = PodepsatCookie(Value, "_UserID")
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as _UserID, with "_UserName" as the cookie name and purpose.
    ''' </summary>
    Public Property _UserName() As String
        Get
            Try
                If System.Web.HttpContext.Current.Request.Cookies("_UserName") Is Nothing Then
                    Dim aCookie As System.Web.HttpCookie
                    aCookie = New System.Web.HttpCookie("_UserName")
                    System.Web.HttpContext.Current.Response.Cookies.Add(aCookie)
                End If
                Return OveritCookie(System.Web.HttpContext.Current.Request.Cookies("_UserName").Value, "_UserName")
            Catch ex As Exception
                Return ""
            End Try
        End Get
        Set(ByVal Value As String)
            If System.Web.HttpContext.Current.Request.Cookies("_UserName") Is Nothing Then
                Dim aCookie As System.Web.HttpCookie
                aCookie = New System.Web.HttpCookie("_UserName")
                System.Web.HttpContext.Current.Response.Cookies.Add(aCookie)
            End If
            System.Web.HttpContext.Current.Response.Cookies("_UserName").Expires = Now.AddDays(30)
            System.Web.HttpContext.Current.Response.Cookies("_UserName").Value = PodepsatCookie(Value, "_UserName")
        End Set
    End Property
    ''' <summary>
    ''' Unlike _UserID and _UserName, this value is stored and returned as plain text without
    ''' sealing, exactly as the browser sends it.
    ''' </summary>
    Public Property _UserRealName() As String
        Get
            Try
                If System.Web.HttpContext.Current.Request.Cookies("_UserRealName") Is Nothing Then
                    Dim aCookie As System.Web.HttpCookie
                    aCookie = New System.Web.HttpCookie("_UserRealName")
                    System.Web.HttpContext.Current.Response.Cookies.Add(aCookie)
                End If
                Return System.Web.HttpContext.Current.Request.Cookies("_UserRealName").Value
            Catch ex As Exception
                Return ""
            End Try
        End Get
        Set(ByVal Value As String)
            If System.Web.HttpContext.Current.Request.Cookies("_UserRealName") Is Nothing Then
                Dim aCookie As System.Web.HttpCookie
                aCookie = New System.Web.HttpCookie("_UserRealName")
                aCookie.Expires = Now.AddDays(30)
                System.Web.HttpContext.Current.Response.Cookies.Add(aCookie)
            End If

            System.Web.HttpContext.Current.Response.Cookies("_UserRealName").Expires = Now.AddDays(30)
            System.Web.HttpContext.Current.Response.Cookies("_UserRealName").Value = Value
        End Set
    End Property
    Public Property _Language() As String
        Get
            Try
                ' When the browser sent no language cookie, "cz" is written to the response and
                ' returned for this request. That cookie has no expiry, so it lasts only for the
                ' browser session.
                If System.Web.HttpContext.Current.Request.Cookies("_Language") Is Nothing Then
                    Dim aCookie As System.Web.HttpCookie
                    aCookie = New System.Web.HttpCookie("_Language")
                    System.Web.HttpContext.Current.Response.Cookies.Add(aCookie)
                    System.Web.HttpContext.Current.Response.Cookies("_Language").Value = "cz"
                    Return "cz"

                End If

                ' The value is returned as-is; Links doubles its single quotes before putting it
                ' into SQL.
                Return System.Web.HttpContext.Current.Request.Cookies("_Language").Value
            Catch ex As Exception
                Return ""
            End Try
        End Get
        Set(ByVal Value As String)
            ' The setter gives the cookie a 30-day lifetime, refreshed on each assignment.
            If System.Web.HttpContext.Current.Request.Cookies("_Language") Is Nothing Then
                Dim aCookie As System.Web.HttpCookie
                aCookie = New System.Web.HttpCookie("_Language")
                aCookie.Expires = Now.AddDays(30)
                System.Web.HttpContext.Current.Response.Cookies.Add(aCookie)
            End If

            System.Web.HttpContext.Current.Response.Cookies("_Language").Expires = Now.AddDays(30)
            System.Web.HttpContext.Current.Response.Cookies("_Language").Value = Value
        End Set
    End Property

#End Region

#Region "Cookies Admin"

    ''' <summary>
    ''' True when Request.UserHostAddress equals one of five fixed strings, both loopback forms
    ''' included, by exact string comparison. VB's Or evaluates every comparison without
    ''' short-circuiting.
    ''' </summary>
    Public ReadOnly Property _IsAdministrator() As Boolean
        Get
            If System.Web.HttpContext.Current.Request.UserHostAddress = "::1" Or
                System.Web.HttpContext.Current.Request.UserHostAddress = "127.0.0.1" Or
                System.Web.HttpContext.Current.Request.UserHostAddress = "203.0.113.1" Or
                System.Web.HttpContext.Current.Request.UserHostAddress = "203.0.113.2" Or
                System.Web.HttpContext.Current.Request.UserHostAddress = "203.0.113.3" Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' This list is the administrator list without its last address, so every super administrator
    ''' is also an administrator. A request from that last address gets True from _IsAdministrator
    ''' and False here.
    ''' </summary>
    Public ReadOnly Property _IsSuperAdministrator() As Boolean
        Get
            If System.Web.HttpContext.Current.Request.UserHostAddress = "::1" Or
                System.Web.HttpContext.Current.Request.UserHostAddress = "127.0.0.1" Or
                System.Web.HttpContext.Current.Request.UserHostAddress = "203.0.113.1" Or
                System.Web.HttpContext.Current.Request.UserHostAddress = "203.0.113.2" Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Session-backed, so unlike the _Path* properties these values are per user. The getter
    ''' returns Nothing when nothing was stored.
    ''' </summary>
    Public Property _NotifyText() As String
        Get
            Return System.Web.HttpContext.Current.Session("_NotifyText")
        End Get
        Set(ByVal Value As String)
            System.Web.HttpContext.Current.Session("_NotifyText") = Value
        End Set
    End Property
    Public Property _Vyhledat() As String
        Get
            Return System.Web.HttpContext.Current.Session("_Vyhledat")
        End Get
        Set(ByVal Value As String)
            System.Web.HttpContext.Current.Session("_Vyhledat") = Value
        End Set
    End Property

#End Region

#Region "Konverze Zakladni"

    ''' <summary>
    ''' Nine image anchor positions; Center is 0, so an uninitialized variable of this enum means
    ''' Center.
    ''' </summary>
    Enum eFotoUmisteni
        Center = 0
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        CenterLeft = 4
        CenterRight = 5
        BottomLeft = 6
        BottomCenter = 7
        BottomRight = 8
    End Enum

#End Region

#Region "BootStrap"

    ''' <summary>
    ''' At md and lg widths the caption takes 4 and 3 of Bootstrap's 12 columns, and the field or
    ''' controls take the remaining 8 and 9, so each pair fills one row. Below md every part is full
    ''' width.
    ''' </summary>
    Public Const gTableColCaption As String = "col-xs-12 col-md-4 col-lg-3 form-caption"
    Public Const gTableColField As String = "col-xs-12 col-md-8 col-lg-9 form-field"
    Public Const gTableColControls As String = "col-xs-12 col-md-8 col-lg-9 form-controls"

#End Region

End Module
