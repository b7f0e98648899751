''' <summary>
''' Deletes the row in [kontakt].[lide] named by the id query parameter, but only when an id is
''' given and Properties._UserID is non-empty. It then sets a notice and redirects to the list.
''' </summary>
Public Class Lide_odstranit
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sID As String = Request.QueryString("id")
        If sID = "" Then Return
        If Properties._UserID = "" Then Return

        DB.ExecuteCommand("DELETE FROM [kontakt].[lide] WHERE id = '" & sID.Replace("'", "''") & "'", "")
        Properties._NotifyText = "Záznam je odstraněný."
        Response.Redirect("/Lide-seznam.html")
    End Sub

End Class
