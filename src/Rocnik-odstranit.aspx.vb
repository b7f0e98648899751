''' <summary>
''' Deletes a category and everything under it: the [projekty].[kategorie] row, then the photo rows
''' and address rows of every project whose rokid matches, then those project rows, and finally the
''' Projekty\&lt;id&gt; photo folder. It then redirects to the category list with a notice.
''' </summary>
Public Class Rocnik_odstranit
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim sID = Request.QueryString("id")

        ' A missing or empty id, or no logged-in _UserID, ends the request before anything is
        ' deleted.
        If sID = "" Then Exit Sub
        If _UserID = "" Then Exit Sub

        DB.ExecuteCommand("DELETE FROM [projekty].[kategorie] WHERE id = '" & Replace(sID, "'", "''") & "'", "")
        ' The project rows must go last because the two deletes before them find their targets
        ' through subqueries on [projekty].[list]. Deleting the projects first would leave their
        ' photo and address rows behind.
        DB.ExecuteCommand("DELETE FROM [projekty].[fotografie] WHERE projektid IN (SELECT id FROM [projekty].[list] WHERE rokid = @rokid)", "", {New SqlParameter("@rokid", sID)})
        DB.ExecuteCommand("DELETE FROM [nastaveni].[adresy] WHERE strankaid = 200 AND zaznamid IN (SELECT id FROM [projekty].[list] WHERE rokid = @rokid)", "", {New SqlParameter("@rokid", sID)})
        DB.ExecuteCommand("DELETE FROM [projekty].[list] WHERE rokid = @rokid", "", {New SqlParameter("@rokid", sID)})

        Try
            Dim sCesta = _PathFoto & "\Projekty\" & sID
            If JeVeSlozce(_PathFoto & "\Projekty", sCesta) Then
                Dim objDirectory As New ZenvoTix.DirectoryDelete
                objDirectory.Delete(sCesta)
            End If
        Catch ex As Exception

        End Try
        _NotifyText = "Kategorie je odstraněná."
        Response.Redirect("/Reference-kategorie-seznam.html")
    End Sub

    Private Function JeVeSlozce(ByVal sZaklad As String, ByVal sCesta As String) As Boolean
        Dim sBase = IO.Path.GetFullPath(sZaklad).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim sFull = IO.Path.GetFullPath(sCesta).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Return sFull.Length > sBase.Length AndAlso sFull.StartsWith(sBase, StringComparison.OrdinalIgnoreCase)
    End Function

End Class
