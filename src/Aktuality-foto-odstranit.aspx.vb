Imports System.Data.SqlClient

Public Class Aktuality_foto_odstranit
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Val reads only leading digits, so a missing or non-numeric kat or id becomes 0, and the
        ' checks below then leave the page blank.
        Dim iAktualitaID As Integer = CInt(Val(Request.QueryString("kat")))
        Dim iID As Integer = CInt(Val(Request.QueryString("id")))

        If iAktualitaID = 0 Then Exit Sub
        If iID = 0 Then Exit Sub
        If _UserID = "" Then Exit Sub

        ' The row is deleted first; a failure while removing the photo folder is swallowed, so the
        ' notice and redirect still follow.
        DB.ExecuteCommand("DELETE FROM [aktuality].[fotogalerie] WHERE id = @id", "", {New SqlParameter("@id", iID)})

        Try
            Dim objDirectory As New ZenvoTix.DirectoryDelete
            objDirectory.Delete(_PathFoto & "\Aktuality\" & iAktualitaID & "\" & iID)
        Catch ex As Exception

        End Try

        _NotifyText = gstrFotografieJeOdstranena
        Response.Redirect("/id-" & iAktualitaID & "/Aktuality-upravit.html")
    End Sub

End Class
