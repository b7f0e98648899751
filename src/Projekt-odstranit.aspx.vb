''' <summary>
''' Deletes one project: its row in [projekty].[list], its photo rows and its address rows with
''' strankaid 200, then its photo folder under Projekty\&lt;kat&gt;\&lt;id&gt;, and redirects to
''' that category's list with a notice. Everything runs in Page_Load on a plain request, gated only
''' on the two query values and _UserID.
''' </summary>
Public Class Projekt_odstranit
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sKategorie = Request.QueryString("kat")
        Dim sID = Request.QueryString("id")

        ' A missing key gives Nothing, which VB's = treats as equal to "", so absent and empty
        ' values both end the request with no output.
        If sID = "" Then Exit Sub
        If sKategorie = "" Then Exit Sub
        If _UserID = "" Then Exit Sub

        DB.ExecuteCommand("DELETE FROM [projekty].[list] WHERE id = '" & Replace(sID, "'", "''") & "'", "")
        DB.ExecuteCommand("DELETE FROM [projekty].[fotografie] WHERE projektid = '" & Replace(sID, "'", "''") & "'", "")
        DB.ExecuteCommand("DELETE FROM [nastaveni].[adresy] WHERE strankaid = 200 AND zaznamid = '" & Replace(sID, "'", "''") & "'", "")

        ' Folder errors are ignored so that the notice and the redirect still follow the row
        ' deletions, which have already run.
        Try
            Dim sCesta = _PathFoto & "\Projekty\" & sKategorie & "\" & sID
            If JeVeSlozce(_PathFoto & "\Projekty", sCesta) Then
                Dim objDirectory As New ZenvoTix.DirectoryDelete
                objDirectory.Delete(sCesta)
            End If
        Catch ex As Exception

        End Try
        _NotifyText = "Reference je odstraněná."
        Response.Redirect("/id-" & sKategorie & "/Reference-seznam.html")
    End Sub

    Private Function JeVeSlozce(ByVal sZaklad As String, ByVal sCesta As String) As Boolean
        Dim sBase = IO.Path.GetFullPath(sZaklad).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim sFull = IO.Path.GetFullPath(sCesta).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Return sFull.Length > sBase.Length AndAlso sFull.StartsWith(sBase, StringComparison.OrdinalIgnoreCase)
    End Function

End Class
