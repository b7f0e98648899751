' Sets up the client scripts at start-up. Application_Start registers one script bundle and turns
' on bundle optimisation, while the other application and session handlers have empty bodies.
Imports System.Web
Imports System.Web.Optimization
Imports System.Web.SessionState

Public Class Global_asax
    Inherits System.Web.HttpApplication

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)

        ' The bundle emits files in the order they are included. jQuery therefore comes before
        ' jQuery UI and Bootstrap, which depend on it, and Basic.js comes last. Pages reference
        ' the whole set by the virtual path ~/Scripts/js.
        BundleTable.Bundles.Add(New ScriptBundle("~/Scripts/js").Include(
                       "~/Scripts/jquery-2.2.0.min.js").Include(
                       "~/Scripts/jquery-ui-1.11.4.min.js").Include(
                       "~/Scripts/fontsmoothie.min.js").Include(
                       "~/Scripts/bootstrap.min.js").Include(
                       "~/Scripts/sweetalert.min.js").Include(
                       "~/Scripts/jquery.slicknav.min.js").Include(
                       "~/Scripts/Basic.js"
           ))

        ' Forces bundling and minification even when debug compilation is on, so ~/Scripts/js
        ' serves one combined, minified file rather than the separate scripts.
        BundleTable.EnableOptimizations = True

    End Sub

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)


    End Sub

    Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' Application_BeginRequest - iniciován při začátku každého požadavku
    End Sub

    Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' Application_AuthenticateRequest iniciován při pokusu o autentizaci použití
    End Sub

    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        ' Application_Error - iniciován při výskytu chyby
    End Sub

    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        '  Session_End - iniciován, když je sezení ukončeno
    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Application_End iniciován, když aplikace končí.
    End Sub

End Class
