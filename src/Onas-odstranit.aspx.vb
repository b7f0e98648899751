Option Strict On
Option Explicit On

Imports System.Web.UI

Public Class Onas_odstranit
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing id gives Nothing, which VB treats as equal to "", so the check below also
        ' exits in that case.
        Dim sID As String = Request.QueryString("id")

        ' kontrola vstupu
        If (sID = "") Then Exit Sub
        ' Nothing is deleted unless a user id is set.
        If (Properties._UserID = "") Then Exit Sub

        ' odstrani zaznam
        DB.ExecuteCommand("DELETE FROM [o-nas].[list] WHERE id = '" & sID.Replace("'", "''") & "'", "")


        ' odstrani adresar s fotografii
        Try
            ' Folder removal sits in a Try with an empty Catch, so any failure here still leads to
            ' the notice and the redirect.
            Dim objDe As ZenvoTix.DirectoryDelete
            objDe = New ZenvoTix.DirectoryDelete

            Dim sZaklad As String = Properties._PathFoto & "\O-nas\"
            Dim sCesta As String = sZaklad & sID
            ' The photo folder is named after the raw id, so it is deleted only when it resolves
            ' to a place inside the base folder.
            If JeUvnitrAdresare(sZaklad, sCesta) Then
                objDe.Delete(sCesta)
            End If

        Catch ex As Exception

        End Try

        ' odejde nahled + formular
        Properties._NotifyText = "Článek je odstraněný."
        Response.Redirect("/Onas-seznam.html")
    End Sub

    ''' <summary>
    ''' GetFullPath resolves ".." segments, so an id such as "..\x" resolves outside the "O-nas"
    ''' folder and returns False. The trailing separator keeps a sibling such as "O-nas2" from
    ''' matching. The length test rejects the base folder itself.
    ''' </summary>
    Private Shared Function JeUvnitrAdresare(ByVal sZaklad As String, ByVal sCesta As String) As Boolean
        Dim sOddelovac As String = System.IO.Path.DirectorySeparatorChar.ToString()
        Dim sPlnyZaklad As String = System.IO.Path.GetFullPath(sZaklad)
        If Not sPlnyZaklad.EndsWith(sOddelovac, StringComparison.Ordinal) Then sPlnyZaklad &= sOddelovac
        Dim sPlnaCesta As String = System.IO.Path.GetFullPath(sCesta).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
        Return sPlnaCesta.Length > sPlnyZaklad.Length AndAlso sPlnaCesta.StartsWith(sPlnyZaklad, StringComparison.OrdinalIgnoreCase)
    End Function
End Class
