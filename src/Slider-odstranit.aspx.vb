''' <summary>
''' Deletes a slider image chosen by the query-string id. It stops silently when the id is missing
''' or non-numeric, or no user id is set. Otherwise it deletes the database row, tries to remove the
''' image folder, sets a notice and redirects to the slider list.
''' </summary>
Public Class Slider_odstranit1
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sID As String = Request.QueryString("id")
        If sID = "" Then Exit Sub
        If Properties._UserID = "" Then Exit Sub
        Dim nID As Integer
        If Not Integer.TryParse(sID, nID) Then Exit Sub

        'odstraneni fotky
        DB.ExecuteCommand("DELETE FROM " & "[uvodni-strana].[slider] WHERE id = '" & sID & "'", "")
        'odstraneni adresaru
        Try
            Dim d As New ZenvoTix.DirectoryDelete
            d.Delete(properties._PathFoto & "\Uvodni-strana\Slider\" & sID)
        Catch ex As Exception
        End Try
        properties._NotifyText = "Snímek je odstraněný."

        Response.Redirect("/Uvodni-strana-slider.html")
    End Sub

End Class
