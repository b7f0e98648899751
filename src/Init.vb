''' <summary>
''' Stores the installation's URLs and disk folders in application-wide state and sends requests
''' without a user to the login page. Initialize must run before anything reads the _Path*
''' properties, including Header's stylesheet choice. getDB reads the "Admin" connection string from
''' configuration.
''' </summary>
Module Init
    Public ReadOnly Property getDB()
        Get
            Return System.Configuration.ConfigurationManager.ConnectionStrings("Admin").ConnectionString
        End Get
    End Property

    Public Sub Initialize()
        If Not System.Web.HttpContext.Current.Server.MapPath("").Contains("Projekty") And Not System.Web.HttpContext.Current.Server.MapPath("").Contains("Dropbox") Then
            _PathAdminRelative = "http://admin.talvidor.example"
            _PathFotoRelative = "http://www.talvidor.example/Foto"
            _PathFoto = "C:\Web\syvorio\talvidor.cz\Web\foto"
            _PathAdmin = "C:\Web\syvorio\talvidor.cz\Web\admin"
            _Path = "C:\Web\syvorio\talvidor.cz\Web"
        Else
            ' In the development branch, paths derive from the site root with "\_Admin\Admin"
            ' swapped for "\_Web". Doubled backslashes produced by the concatenation are collapsed
            ' afterwards.
            Dim adr As String = System.Web.HttpContext.Current.Server.MapPath("/").Replace("\_Admin\Admin", "\_Web")

            _PathAdminRelative = "http://localhost:17330"
            _PathFotoRelative = "http://localhost:17330/Foto"

            _PathFoto = adr & "\www\foto"
            _PathAdmin = adr & "\admin"
            _Path = adr & "\www"

            _Path = _Path.Replace("\\", "\")
            _PathFoto = _PathFoto.Replace("\\", "\")
            _PathAdmin = _PathAdmin.Replace("\\", "\")
        End If

        ' An empty _UserID (missing or unverifiable cookie) triggers the redirect to the login
        ' address, unless the URL already points at Prihlasit.aspx.
        If _UserID = "" Then
            If System.Web.HttpContext.Current.Request.Url.ToString.Contains(_PathAdminRelative & "/Prihlasit.aspx") = False Then
                System.Web.HttpContext.Current.Response.Redirect(_PathAdminRelative & gadrPrihlasit)
            End If
        End If
    End Sub

End Module
