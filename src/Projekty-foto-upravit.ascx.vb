''' <summary>
''' Edits one project photo. On first load it fills the placement dropdown and shows the stored
''' description and a Nahled3 preview, or the upload control when no preview file exists. Every
''' request rebuilds the photo folder paths from strankaid, blokid and id, and each postback handler
''' first saves the description and placement through UlozitZaznam before acting. An upload replaces
''' the folder with a fresh versioned subfolder holding the original and three resized copies.
''' Deleting removes the folder and clears the stored file name.
''' </summary>
Public Class Projekty_foto_upravit
    Inherits System.Web.UI.UserControl

    Public cTitle As Title

    Public sKategorieID As String
    Public sProjektID As String
    Public sID As String
    Public sAdresaSave As String = "/Reference-foto-upravit.html"
    Public sAdresaStorno As String = "/Reference-upravit.html"
    Public sTable As String = "[projekty].[fotografie]"
    Public bShowLocalization As Boolean = True
    Public bPovolitVerzeFotografii As Boolean = True

    ''' <summary>
    ''' Both paths are rebuilt on every request. NacistData and the upload handler append
    ''' \v&lt;fotoverze&gt;, so in the delete handler they still point at the unversioned photo
    ''' folder.
    ''' </summary>
    Dim sFotoCestaRelativni As String
    Dim sFotoCestaAbsolutni As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        cmdSave.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání záznamu...');")
        cmdStorno.Attributes.Add("onclick", "ShowPopInfo('Probíhá načítání stránky...');")

        ' These are read on every request, postbacks included, because the click and upload
        ' handlers build paths and redirects from these fields.
        sKategorieID = Request.QueryString("strankaid")
        sProjektID = Request.QueryString("blokid")
        sID = Request.QueryString("id")

        sFotoCestaRelativni = _PathFotoRelative & "/Projekty/" & sKategorieID & "/" & sProjektID & "/" & sID
        sFotoCestaAbsolutni = _PathFoto & "\Projekty\" & sKategorieID & "\" & sProjektID & "\" & sID

        Dim loc = New ZenvoTix.Localize
        loc.RadAsyncUpload(cmdFoto)

        cmdFoto.OnClientFilesUploaded = "fUploaded"
        cmdFoto.AllowedFileExtensions = New String() {".jpg", ".png"}

        lblBC.Text = "<a href=""/id-" & Server.HtmlEncode(sKategorieID) & "/Reference-seznam.html"">Reference</a>"
        ' The title column is nadpis followed by the language code, and nadpiscz is used as a
        ' fallback when that value is empty.
        Dim dt = DB.ExecuteSelectCommand("SELECT nadpiscz, nadpis" & _Language & " FROM [projekty].[list] WHERE id = '" & Replace(sProjektID, "'", "''") & "'", "")
        If dt.Rows.Count > 0 Then
            Dim sTextBC = CStr(dt.Rows(0)("nadpis" & _Language))
            If sTextBC = "" Then sTextBC = CStr(dt.Rows(0)("nadpiscz"))

            lblBC.Text &= "➞ <a href=""/zaznamid-" & Server.HtmlEncode(sKategorieID) & "-" & Server.HtmlEncode(sProjektID) & "/Reference-upravit.html"">" & Server.HtmlEncode(sTextBC) & "</a>"
            cTitle._Nadpis(sTextBC)
        End If

        lblBC.Text &= "➞ Upravit fotografii"
        If sID <> "" Then
            lblCaption.Text = "Upravit fotografii"
            cTitle._Podnadpis("upravit fotografii")
        End If

        ' Filling the controls only on the first load keeps the user's edits on postback, where
        ' view state restores them and UlozitZaznam reads them.
        If Not IsPostBack Then
            UmisteniFotografie()
            NacistData()
        End If
    End Sub

    Sub UmisteniFotografie()
        Dim foto = New ZenvoTix.Foto_umisteni
        foto.NaplnitRozbalovaciSeznam(ddFoto_umisteni)
    End Sub

    Sub NacistData()
        Dim dt = DB.ExecuteSelectCommand("SELECT * FROM " & sTable & " WHERE id = '" & Replace(sID, "'", "''") & "'", "")
        ' An unknown id leaves the fields unfilled.
        If dt.Rows.Count = 0 Then Exit Sub

        Dim dr = dt.Rows(0)

        txtPopis.Text = CStr(dr("popis" & _Language))
        ddFoto_umisteni.SelectedValue = CStr(dr("foto_umisteni"))

        ' For other languages the Czech description is shown beside the field for reference. For
        ' Czech, the localization labels are hidden through a response script.
        If _Language <> "cz" Then
            lblPopis.Text = CStr(dr("popiscz"))
        Else
            ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
        End If

        If bPovolitVerzeFotografii Then
            sFotoCestaAbsolutni &= "\v" & dr("fotoverze")
            sFotoCestaRelativni &= "/v" & dr("fotoverze")
        End If

        ' The stored name plus extension must exist in Nahled3. Otherwise the record is treated as
        ' having no photo, and only the upload control is offered.
        If IO.File.Exists(sFotoCestaAbsolutni & "\Nahled3\" & dr("fotonazev") & dr("fotopripona")) Then
            lblFoto.Text = "<img src=""" & sFotoCestaRelativni & "/Nahled3/" & dr("fotonazev") & dr("fotopripona") & """ alt=""" & dr("fotonazev") & """ />"
            cmdFoto.Visible = False
            lblFoto.Visible = True
            cmdFotoDelete.Visible = True
        Else
            lblFoto.Visible = False
            cmdFotoDelete.Visible = False
            cmdFoto.Visible = True
        End If
    End Sub

    Private Sub cmdFoto_FileUploaded(ByVal sender As Object, ByVal e As Telerik.Web.UI.FileUploadedEventArgs) Handles cmdFoto.FileUploaded

        ' The description and placement are saved first, so edits typed before uploading are not
        ' lost by the redirect.
        UlozitZaznam()

        If Not JeVeSlozce(_PathFoto & "\Projekty", sFotoCestaAbsolutni) Then Exit Sub

        ' Each file starts from the same folder, so its version folder is not appended to the last one's.
        Dim sZakladAbsolutni As String = sFotoCestaAbsolutni, sZakladRelativni As String = sFotoCestaRelativni
        ' Each pass deletes the whole photo folder, older versions included, before writing. With
        ' several files, only the last one's folder and name remain.
        For i As Int16 = 0 To cmdFoto.UploadedFiles.Count - 1
            sFotoCestaAbsolutni = sZakladAbsolutni
            sFotoCestaRelativni = sZakladRelativni
            Dim doc = New ZenvoTix.Document
            Dim sFileName = doc.OdstranitDiakritiku(IO.Path.GetFileNameWithoutExtension(cmdFoto.UploadedFiles(i).FileName), "-")
            Dim sFileExtension = IO.Path.GetExtension(cmdFoto.UploadedFiles(i).FileName)

            Dim objDirectory = New ZenvoTix.DirectoryDelete
            objDirectory.Delete(sFotoCestaAbsolutni)

            If bPovolitVerzeFotografii Then
                Dim dt = DB.ExecuteSelectCommand("SELECT fotoverze FROM " & sTable & " WHERE id = '" & Replace(sID, "'", "''") & "'", "")
                If dt.Rows.Count > 0 Then
                    Dim dr = dt.Rows(0)
                    ' The version only grows. For example, 0 becomes 1 and 3 becomes 4, and the
                    ' files then go to ...\<id>\v4 with the matching /v4 relative path. The new
                    ' number is stored before any file is written.
                    If dr("fotoverze") = 0 Then
                        dr("fotoverze") = 1
                    Else
                        dr("fotoverze") = dr("fotoverze") + 1
                    End If

                    sFotoCestaAbsolutni &= "\v" & dr("fotoverze")
                    sFotoCestaRelativni &= "/v" & dr("fotoverze")

                    DB.ExecuteCommand("UPDATE " & sTable & " SET fotoverze = " & dr("fotoverze") & " WHERE id = '" & Replace(sID, "'", "''") & "'", "")
                End If
            End If

            System.IO.Directory.CreateDirectory(sFotoCestaAbsolutni)
            ' The upload is kept as original<ext>. The three copies are derived from it into
            ' Nahled1, Nahled2 and Nahled3 with size arguments 1280/0, 450/0 and 0/200, and
            ' NacistData later looks for the Nahled3 copy.
            cmdFoto.UploadedFiles(i).SaveAs(sFotoCestaAbsolutni & "\original" & sFileExtension)

            Dim objImage = New ZenvoTix.Images.Images
            objImage.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled1", "original" & sFileExtension, sFileName, 1280, 0, 80, sFileExtension)
            objImage.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled2", "original" & sFileExtension, sFileName, 450, 0, 80, sFileExtension)
            objImage.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled3", "original" & sFileExtension, sFileName, 0, 200, 80, sFileExtension)

            ' NacistData joins the diacritic-stripped name and the extension to find the preview.
            DB.ExecuteCommand("UPDATE " & sTable & " SET fotonazev = '" & Replace(sFileName, "'", "''") & "', fotopripona = '" & Replace(sFileExtension, "'", "''") & "' WHERE id = '" & Replace(sID, "'", "''") & "'", "")
        Next

        Response.Redirect("/strankaid-" & sKategorieID & "-" & sProjektID & "-" & sID & sAdresaSave)
    End Sub

    Private Sub cmdFotoDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFotoDelete.Click

        ' Here the paths lack the version folder, so the deletion removes every version of this
        ' photo at once.
        UlozitZaznam()

        Try
            If JeVeSlozce(_PathFoto & "\Projekty", sFotoCestaAbsolutni) Then
                Dim objDirectory = New ZenvoTix.DirectoryDelete
                objDirectory.Delete(sFotoCestaAbsolutni)
            End If
        Catch ex As Exception

        End Try

        ' Clearing the name makes NacistData find no preview, so it shows the upload control
        ' again.
        DB.ExecuteCommand("UPDATE " & sTable & " SET fotonazev = '', fotopripona = '' WHERE id = '" & Replace(sID, "'", "''") & "'", "")

        Response.Redirect("/strankaid-" & sKategorieID & "-" & sProjektID & "-" & sID & sAdresaSave)
    End Sub

    Sub UlozitZaznam()
        ' The description column follows _Language. The dropdown value is inserted unquoted, so it
        ' must be numeric.
        DB.ExecuteCommand("UPDATE " & sTable & " SET popis" & _Language & " = '" & _PrevestTextNaBezpecny(txtPopis.Text) & "', foto_umisteni = " & ddFoto_umisteni.SelectedItem.Value & " WHERE id = '" & Replace(sID, "'", "''") & "'", "")
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        UlozitZaznam()
        ' Both buttons return to the project's edit page at the gallery anchor, but only save
        ' writes the fields first.
        Response.Redirect("/zaznamid-" & sKategorieID & "-" & sProjektID & sAdresaStorno & "#fotogalerie")
    End Sub

    Private Sub cmdStorno_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdStorno.Click
        Response.Redirect("/zaznamid-" & sKategorieID & "-" & sProjektID & sAdresaStorno & "#fotogalerie")
    End Sub

    Private Function JeVeSlozce(ByVal sZaklad As String, ByVal sCesta As String) As Boolean
        Dim sBase = IO.Path.GetFullPath(sZaklad).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim sFull = IO.Path.GetFullPath(sCesta).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Return sFull.Length > sBase.Length AndAlso sFull.StartsWith(sBase, StringComparison.OrdinalIgnoreCase)
    End Function
End Class
