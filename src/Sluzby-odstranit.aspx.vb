''' <summary>
''' Deletes the [sluzby].[list] row whose id comes from the query string, sets a notice and
''' redirects to the list page; an empty id or user ID stops it before deleting.
''' </summary>
Public Class Sluzby_odstranit
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Dim sID As String = Request.QueryString("id")
        If sID = "" Then Exit Sub
        If Properties._UserID = "" Then Exit Sub

        DB.ExecuteCommand("DELETE FROM [sluzby].[list] WHERE id = '" & sID.Replace("'", "''") & "'", "")
        Properties._NotifyText = "Článek je odstraněný."
        Response.Redirect("/Sluzby-seznam.html")
    End Sub

End Class
