' An ASP.NET user control for creating or editing one category record and its photo. Page_Load
' reads the id from the query string, builds the photo folder paths and switches the form between
' new and edit modes. On the first request, NacistData fills the fields for the current language.
' Each save, upload and photo-delete handler first calls UlozitZaznam, which inserts a row when
' there is no id and then writes the text fields and link. Uploads and photo deletion therefore
' work on a stored row, then redirect back to the edit page for that id.
Imports Telerik.Web.UI

Public Class Projekty_rocnik_upravit
    Inherits System.Web.UI.UserControl

    Public cTitle As Title
    Public sID As String
    Public sAdresaSave As String = "/Reference-kategorie-seznam.html"
    Public sAdresaStorno As String = "/Reference-kategorie-seznam.html"
    Public sTable As String = "[projekty].[kategorie]"
    ''' <summary>
    ''' The disk folder matching sFotoCestaRelativni; NacistData appends the version subfolder to
    ''' both paths.
    ''' </summary>
    Dim sFotoCestaRelativni As String
    Dim sFotoCestaAbsolutni As String
    ''' <summary>
    ''' When True, photos go to a "v" subfolder named after the fotoverze column, e.g. fotoverze 3
    ''' gives ...\Rocnik\v3.
    ''' </summary>
    Public bPovolitVerzeFotografii As Boolean = True


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        cmdSave.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání záznamu...');")

        cTitle._Nadpis("Reference - kategorie")
        sID = Request.QueryString("id")
        Dim nID As Integer
        ' A non-numeric id is cleared, so only numeric ids reach the paths and queries, and the
        ' form falls back to new-record mode.
        If Not Integer.TryParse(sID, nID) Then sID = ""

        sFotoCestaRelativni = _PathFotoRelative & "/Projekty/" & sID & "/Rocnik"
        sFotoCestaAbsolutni = _PathFoto & "\Projekty\" & sID & "\Rocnik"

        Dim localize As New ZenvoTix.Localize
        localize.RadAsyncUpload(cmdFoto)
        cmdFoto.OnClientFilesUploaded = "fUploaded"
        cmdFoto.AllowedFileExtensions = New String() {".jpg", ".png"}

        lblBC.Text = "<a href=""/Reference-kategorie-seznam.html"">Reference - kategorie</a>"

        ' Id 0 is treated like a missing id, as a new record.
        If sID = "0" Then sID = ""
        If sID <> "" Then
            lblCaption.Text = "Reference - upravit kategorii"
            cTitle._Podnadpis("upravit")
        Else
            lblCaption.Text = "Reference - nová kategorie"
            cTitle._Podnadpis("nová kategorie")
            lblBC.Text &= "➞ Nová kategorie"
            chkZobrazit.Checked = True
            cmdFotoDelete.Visible = False
        End If


        ' Fields load only on the first request; on postbacks the posted values stay and are what
        ' the handlers save.
        If Not IsPostBack Then NacistData()
        txtNadpis.Focus()

    End Sub

    Public Sub NacistData()
        If sID = "" Then
            ' With no record there is no Czech reference text, so the localization labels are
            ' hidden.
            ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
            Exit Sub
        End If

        Dim dt As DataTable
        dt = DB.ExecuteSelectCommand("SELECT * FROM " & sTable & " WHERE id = '" & sID & "'", "")
        If dt.Rows.Count = 0 Then Exit Sub
        With dt.Rows(0)
            txtNadpis.Text = .Item("nadpis" & _Language)
            txtText.Text = .Item("text" & _Language)
            chkZobrazit.Checked = .Item("zobrazit" & _Language)

            ' For other languages the Czech title and text are shown beside the inputs as
            ' reference; in Czech they would repeat the inputs, so they are hidden.
            If _Language <> "cz" Then
                lblNadpis.Text = .Item("nadpiscz")
                lblText.Text = .Item("textcz")
            Else
                ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
            End If
            ' On postbacks NacistData does not run, so in the handlers the paths stay at the base
            ' Rocnik folder.
            If bPovolitVerzeFotografii Then
                sFotoCestaAbsolutni &= "\v" & .Item("fotoverze")
                sFotoCestaRelativni &= "/v" & .Item("fotoverze")
            End If
            ' The preview uses the Nahled3 copy. If that file is missing, the upload control is
            ' shown instead of the image and delete button.
            If System.IO.File.Exists(sFotoCestaAbsolutni & "\Nahled3\" & .Item("fotonazev") & .Item("fotopripona")) Then
                lblFoto.Text = "<img src=""" & sFotoCestaRelativni & "/Nahled3/" & .Item("fotonazev") & .Item("fotopripona") & """ alt=""" & .Item("fotonazev") & """ />"
                cmdFoto.Visible = False
                lblFoto.Visible = True
                cmdFotoDelete.Visible = True
            Else
                lblFoto.Visible = False
                cmdFotoDelete.Visible = False
                cmdFoto.Visible = True
            End If
            lblBC.Text &= "➞ " & txtNadpis.Text
        End With

        ' Uses the same arguments as the SaveLinkRocnik call in UlozitZaznam, so the link fields
        ' read and written match.
        Links.LoadLinkRocnik(200, 0, sID, txtTitle.Text, txtLink.Text, "", txtDescription.Text, "")
    End Sub

    Private Sub cmdFoto_FileUploaded(sender As Object, e As FileUploadedEventArgs) Handles cmdFoto.FileUploaded
        ' Saving first gives a new record its id in sID before the folder paths are rebuilt from
        ' it.
        UlozitZaznam()

        ' Rebuilt because in new mode Page_Load built them with an empty id.
        sFotoCestaRelativni = _PathFotoRelative & "/Projekty/" & sID & "/Rocnik"
        sFotoCestaAbsolutni = _PathFoto & "\Projekty\" & sID & "\Rocnik"

        ' Each file starts from the same folder, so its version folder is not appended to the last one's.
        Dim sZakladAbsolutni As String = sFotoCestaAbsolutni, sZakladRelativni As String = sFotoCestaRelativni
        For i As Int16 = 0 To cmdFoto.UploadedFiles.Count - 1
            sFotoCestaAbsolutni = sZakladAbsolutni
            sFotoCestaRelativni = sZakladRelativni
            Dim doc As New Admin.ZenvoTix.Document
            Dim sFotoNazev As String = doc.OdstranitDiakritiku(System.IO.Path.GetFileNameWithoutExtension(cmdFoto.UploadedFiles(i).FileName), "-")
            Dim sFotoPripona As String = System.IO.Path.GetExtension(cmdFoto.UploadedFiles(i).FileName)

            Dim d As New Admin.ZenvoTix.DirectoryDelete 'Smazeme prebytecny adresar s fotkou
            ' The base folder is removed before each file is saved, so only the latest upload
            ' stays on disk.
            d.Delete(sFotoCestaAbsolutni)

            If bPovolitVerzeFotografii Then
                Dim dt As DataTable
                dt = DB.ExecuteSelectCommand("SELECT fotoverze FROM " & sTable & " WHERE id = '" & sID & "'", "")

                If dt.Rows.Count > 0 Then
                    With dt.Rows(0)
                        ' Version 0 becomes 1, otherwise it goes up by one, e.g. 4 to 5. The new
                        ' v5 folder gives the image a new URL, and the value is written back so
                        ' NacistData builds the same path.
                        If .Item("fotoverze") = 0 Then
                            .Item("fotoverze") = 1
                        Else
                            .Item("fotoverze") += 1
                        End If
                        sFotoCestaAbsolutni &= "\v" & .Item("fotoverze")
                        sFotoCestaRelativni &= "/v" & .Item("fotoverze")
                        DB.ExecuteCommand("UPDATE " & sTable & " SET fotoverze = " & .Item("fotoverze") & " WHERE id = '" & sID & "'", "")
                    End With
                End If
            End If
            System.IO.Directory.CreateDirectory(sFotoCestaAbsolutni)
            ' Saved as "original" plus the extension; the SaveFoto calls below read it from there.
            cmdFoto.UploadedFiles(i).SaveAs(sFotoCestaAbsolutni & "\original" & sFotoPripona)

            'Natahni si fotku a uloz jeji zmenu
            Dim foto As New Admin.ZenvoTix.Images.Images

            ' Three copies are written under the cleaned name into Nahled1, Nahled2 and Nahled3;
            ' NacistData shows the Nahled3 one.
            foto.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled1", "original" & sFotoPripona, sFotoNazev, 1280, 0, 80, sFotoPripona)
            foto.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled2", "original" & sFotoPripona, sFotoNazev, 600, 0, 80, sFotoPripona)
            foto.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled3", "original" & sFotoPripona, sFotoNazev, 0, 150, 80, sFotoPripona)

            ' Name and extension are stored so NacistData can find the Nahled3 file; quotes are
            ' doubled for the SQL literal.
            DB.ExecuteCommand("UPDATE " & sTable & " SET fotonazev = '" & sFotoNazev.Replace("'", "''") & "', fotopripona = '" & sFotoPripona.Replace("'", "''") & "' WHERE id = '" & sID & "'", "")
        Next

        ' The redirect carries the possibly new id, so the page reloads in edit mode.
        Response.Redirect("/id-" & sID & "/Reference-kategorie-upravit.html")
    End Sub

    Private Sub cmdFotoDelete_Click(sender As Object, e As EventArgs) Handles cmdFotoDelete.Click
        UlozitZaznam()
        ' Errors while deleting the folder are ignored, so the columns below are still cleared.
        Try
            Dim d As New Admin.ZenvoTix.DirectoryDelete
            d.Delete(sFotoCestaAbsolutni)
        Catch ex As Exception

        End Try
        ' With an empty name and extension, NacistData finds no Nahled3 file and shows the upload
        ' control again.
        DB.ExecuteCommand("UPDATE " & sTable & " SET fotonazev = '', fotopripona = '' WHERE id = '" & sID & "'", "")
        Response.Redirect("/id-" & sID & "/Reference-kategorie-upravit.html")
    End Sub

    Sub UlozitZaznam()
        If sID = "" Then
            Dim sort As Int16 = 1
            Dim dt As DataTable = DB.ExecuteSelectCommand("SELECT max(sort) FROM " & sTable, "")
            Try
                ' If this fails, e.g. when max(sort) is NULL on an empty table, sort stays 1.
                sort = dt.Rows(0).Item(0) + 1
            Catch ex As Exception

            End Try
            DB.ExecuteCommand("INSERT INTO " & sTable & " (sort) VALUES (" & sort & ")", "")
            ' The new row's id is read back as the largest id in the table.
            dt = DB.ExecuteSelectCommand("SELECT max(id) FROM " & sTable, "")
            sID = dt.Rows(0).Item(0)
        End If

        ' Writes only the columns for the current language; the other languages' columns are
        ' untouched.
        DB.ExecuteCommand("UPDATE " & sTable & " SET nadpis" & _Language & " = '" & _PrevestTextNaBezpecny(txtNadpis.Text) & "', text" & _Language & " = '" & _PrevestTextNaBezpecny(txtText.Text) & "', zobrazit" & _Language & " = '" & chkZobrazit.Checked & "' WHERE id = " & sID, "")

        'Ulozeni odkazu
        Links.SaveLinkRocnik(200, 0, sID, txtTitle.Text, txtLink.Text, "", txtDescription.Text, "")
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        UlozitZaznam()
        ' After saving, control returns to sAdresaStorno, which by default is the same list
        ' address as sAdresaSave.
        Response.Redirect(sAdresaStorno)
    End Sub

    Private Sub cmdStorno_Click(sender As Object, e As EventArgs) Handles cmdStorno.Click
        ' Cancel leaves without saving anything.
        Response.Redirect(sAdresaStorno)
    End Sub

End Class
