''' <summary>
''' Deletes a single project photo: its [projekty].[fotografie] row by id, then its folder
''' Projekty\&lt;strankaid&gt;\&lt;blokid&gt;\&lt;id&gt;, and redirects back to the project's edit
''' page with a notice. Nothing happens unless all three query values and _UserID are non-empty.
''' </summary>
Public Class Projekty_foto_odstranit
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sKategorieID = Request.QueryString("strankaid")
        Dim sProjektID = Request.QueryString("blokid")
        Dim sID = Request.QueryString("id")

        If sKategorieID = "" Then Exit Sub
        If sProjektID = "" Then Exit Sub
        If sID = "" Then Exit Sub
        If _UserID = "" Then Exit Sub

        DB.ExecuteCommand("DELETE FROM [projekty].[fotografie] WHERE id = '" & Replace(sID, "'", "''") & "'", "")

        Try
            Dim sCesta = _PathFoto & "\Projekty\" & sKategorieID & "\" & sProjektID & "\" & sID
            If JeVeSlozce(_PathFoto & "\Projekty", sCesta) Then
                Dim objDirectory As New ZenvoTix.DirectoryDelete
                objDirectory.Delete(sCesta)
            End If
        Catch ex As Exception

        End Try

        _NotifyText = "Fotografie je odstraněná."
        Response.Redirect("/zaznamid-" & sKategorieID & "-" & sProjektID & "/Reference-upravit.html")
    End Sub

    ''' <summary>
    ''' Both paths are made absolute and given exactly one trailing separator. A sibling such as
    ''' Projekty2 then fails the prefix test, and the root itself fails the length test. Any ..\
    ''' segments are resolved before the comparison.
    ''' </summary>
    Private Function JeVeSlozce(ByVal sZaklad As String, ByVal sCesta As String) As Boolean
        Dim sBase = IO.Path.GetFullPath(sZaklad).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim sFull = IO.Path.GetFullPath(sCesta).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Return sFull.Length > sBase.Length AndAlso sFull.StartsWith(sBase, StringComparison.OrdinalIgnoreCase)
    End Function

End Class
