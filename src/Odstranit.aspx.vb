''' <summary>
''' Deletes the record named by the id query-string value, but only when that value and _UserID are
''' both non-empty. It removes the record's row, its gallery rows and its address rows with
''' strankaid 100, doubling apostrophes in the id. It then deletes the photo folder only if it sits
''' directly under the Aktuality base, ignores any error there, sets a notice and redirects to the
''' list.
''' </summary>
Public Class Odstranit
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sID As String = Request.QueryString("id")
        If sID = "" Then
            Exit Sub
        End If
        If _UserID = "" Then
            Exit Sub
        End If
        Dim sIDSql As String = sID.Replace("'", "''")
        DB.ExecuteCommand("DELETE FROM [aktuality].[list] WHERE id = '" & sIDSql & "'", "")
        DB.ExecuteCommand("DELETE FROM [aktuality].[fotogalerie] WHERE zaznamid = '" & sIDSql & "'", "")
        DB.ExecuteCommand("DELETE FROM [nastaveni].[adresy] WHERE zaznamid = '" & sIDSql & "' AND strankaid = 100", "")
        Try
            Dim sBase As String = System.IO.Path.GetFullPath(_PathFoto & "\Aktuality\")
            Dim sFolder As String = System.IO.Path.GetFullPath(_PathFoto & "\Aktuality\" & sID)
            If String.Equals(System.IO.Path.GetDirectoryName(sFolder), sBase.TrimEnd(System.IO.Path.DirectorySeparatorChar), StringComparison.OrdinalIgnoreCase) Then
                Dim oFolder As New ZenvoTix.DirectoryDelete
                oFolder.Delete(sFolder)
            End If
        Catch ex As Exception
        End Try
        _NotifyText = "Aktualita je odstraněná."
        Response.Redirect("/Aktuality-seznam.html")
    End Sub

End Class
