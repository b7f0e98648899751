Imports System.Data.SqlClient

Public Class Aktuality_foto_upravit
    Inherits System.Web.UI.UserControl

    Public cTitle As Title

    Public sAktualitaID As String
    Public sID As String
    Public sAdresaSave As String = "/Aktuality-foto-upravit.html"
    Public sAdresaStorno As String = "/Aktuality-upravit.html"
    ''' <summary>
    ''' Spliced into the SQL text of every query here, so the table must have the per-language popis
    ''' columns, foto_umisteni, fotoverze, fotonazev and fotopripona.
    ''' </summary>
    Public sTable As String = "[aktuality].[fotogalerie]"
    ''' <summary>
    ''' When True, each upload gets a new v{n} folder and fotoverze grows by one, so the image
    ''' address changes with every upload.
    ''' </summary>
    Public bPovolitVerzeFotografii As Boolean = True

    ''' <summary>
    ''' Built in Page_Load on every request; only NacistData and the upload handler add the version
    ''' folder, so on postback elsewhere they hold the photo's base folder.
    ''' </summary>
    Dim sFotoCestaRelativni As String
    Dim sFotoCestaAbsolutni As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        cmdSave.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání záznamu...');")
        cmdStorno.Attributes.Add("onclick", "ShowPopInfo('Probíhá načítání stránky...');")

        ' CInt(Val(...)) makes a missing or non-numeric value "0" and "12abc" "12"; the ids are
        ' then reused as strings in paths and addresses.
        sAktualitaID = CStr(CInt(Val(Request.QueryString("kat"))))
        sID = CStr(CInt(Val(Request.QueryString("id"))))

        sFotoCestaRelativni = _PathFotoRelative & "/Aktuality/" & sAktualitaID & "/" & sID
        sFotoCestaAbsolutni = _PathFoto & "\Aktuality\" & sAktualitaID & "\" & sID

        Dim loc = New ZenvoTix.Localize
        loc.RadAsyncUpload(cmdFoto)

        cmdFoto.OnClientFilesUploaded = "fUploaded"
        cmdFoto.AllowedFileExtensions = New String() {".jpg", ".png"}

        cTitle._Nadpis("Aktuality")
        lblBC.Text = "<a href=""/Aktuality-seznam.html"">Aktuality</a>"
        Dim dt = DB.ExecuteSelectCommand("SELECT nadpiscz, nadpis" & _Language & " FROM [aktuality].[list] WHERE id = @id", "", {New SqlParameter("@id", CInt(sAktualitaID))})
        If dt.Rows.Count > 0 Then
            Dim sTextBC = CStr(dt.Rows(0)("nadpis" & _Language))
            If sTextBC = "" Then sTextBC = CStr(dt.Rows(0)("nadpiscz"))

            lblBC.Text &= "➞ <a href=""/id-" & sAktualitaID & sAdresaStorno & """>" & Server.HtmlEncode(sTextBC) & "</a>"
            cTitle._Nadpis(sTextBC)
        End If

        lblBC.Text &= "➞ Upravit fotografii"
        lblCaption.Text = "Upravit fotografii"
        cTitle._Podnadpis("upravit fotografii")

        ' Only on the first request: the combo list is appended to, so a second fill would list
        ' each placement twice, and reloading would overwrite what the user typed.
        If Not IsPostBack Then
            Dim foto = New ZenvoTix.Foto_umisteni
            foto.NaplnitRozbalovaciSeznam(ddFoto_umisteni)
            NacistData()
        End If
    End Sub

    Sub NacistData()
        Dim dt = DB.ExecuteSelectCommand("SELECT * FROM " & sTable & " WHERE id = @id", "", {New SqlParameter("@id", CInt(sID))})
        If dt.Rows.Count = 0 Then Exit Sub

        Dim dr = dt.Rows(0)

        txtPopis.Text = CStr(dr("popis" & _Language))
        ddFoto_umisteni.SelectedValue = CStr(dr("foto_umisteni"))

        ' For a language other than cz the Czech description is shown next to the field for
        ' reference; for cz that hint is hidden.
        If _Language <> "cz" Then
            lblPopis.Text = CStr(dr("popiscz"))
        Else
            ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
        End If

        If bPovolitVerzeFotografii Then
            sFotoCestaAbsolutni &= "\v" & dr("fotoverze")
            sFotoCestaRelativni &= "/v" & dr("fotoverze")
        End If

        ' The Nahled3 copy, the third one the upload handler writes, decides the view: if it
        ' exists it is shown with the delete button, otherwise the upload control is offered.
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

    ''' <summary>
    ''' The text fields are saved first, because the redirect at the end would otherwise drop what
    ''' was typed.
    ''' </summary>
    Private Sub cmdFoto_FileUploaded(ByVal sender As Object, ByVal e As Telerik.Web.UI.FileUploadedEventArgs) Handles cmdFoto.FileUploaded
        UlozitZaznam()

        ' Each file starts from the same folder, so its version folder is not appended to the last one's.
        Dim sZakladAbsolutni As String = sFotoCestaAbsolutni, sZakladRelativni As String = sFotoCestaRelativni
        For i As Int16 = 0 To cmdFoto.UploadedFiles.Count - 1
            sFotoCestaAbsolutni = sZakladAbsolutni
            sFotoCestaRelativni = sZakladRelativni
            Dim doc = New ZenvoTix.Document
            Dim sFileName = doc.OdstranitDiakritiku(IO.Path.GetFileNameWithoutExtension(cmdFoto.UploadedFiles(i).FileName), "-")
            Dim sFileExtension = IO.Path.GetExtension(cmdFoto.UploadedFiles(i).FileName)

            Dim objDirectory = New ZenvoTix.DirectoryDelete
            ' This runs on the base folder, so every older version folder is removed before the
            ' new one is made; DirectoryDelete keeps files less than a second old.
            objDirectory.Delete(sFotoCestaAbsolutni)

            If bPovolitVerzeFotografii Then
                Dim dt = DB.ExecuteSelectCommand("SELECT fotoverze FROM " & sTable & " WHERE id = @id", "", {New SqlParameter("@id", CInt(sID))})
                If dt.Rows.Count > 0 Then
                    ' E.g. a stored fotoverze of 3 gives folder v4, and the row is set to 4.
                    Dim iVerze As Integer = CInt(dt.Rows(0)("fotoverze")) + 1
                    sFotoCestaAbsolutni &= "\v" & iVerze
                    sFotoCestaRelativni &= "/v" & iVerze
                    DB.ExecuteCommand("UPDATE " & sTable & " SET fotoverze = @verze WHERE id = @id", "", {New SqlParameter("@verze", iVerze), New SqlParameter("@id", CInt(sID))})
                End If
            End If

            System.IO.Directory.CreateDirectory(sFotoCestaAbsolutni)
            cmdFoto.UploadedFiles(i).SaveAs(sFotoCestaAbsolutni & "\original" & sFileExtension)

            Dim objImage = New ZenvoTix.Images.Images
            ' The upload is kept as original.{ext}, and three copies with the cleaned file name go
            ' into Nahled1, Nahled2 and Nahled3 with different size arguments.
            objImage.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled1", "original" & sFileExtension, sFileName, 1280, 0, 80, sFileExtension)
            objImage.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled2", "original" & sFileExtension, sFileName, 600, 0, 80, sFileExtension)
            objImage.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled3", "original" & sFileExtension, sFileName, 0, 150, 80, sFileExtension)

            ' With several files each pass overwrites name and extension and raises fotoverze
            ' again, so the row describes only the last file.
            DB.ExecuteCommand("UPDATE " & sTable & " SET fotonazev = @nazev, fotopripona = @pripona WHERE id = @id", "", {New SqlParameter("@nazev", sFileName), New SqlParameter("@pripona", sFileExtension), New SqlParameter("@id", CInt(sID))})
        Next

        Response.Redirect("/zaznamid-" & sAktualitaID & "-" & sID & sAdresaSave)
    End Sub

    Private Sub cmdFotoDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFotoDelete.Click
        UlozitZaznam()

        ' On this postback NacistData has not run, so the path is the base folder and all version
        ' folders of the photo go with it.
        Try
            Dim objDirectory = New ZenvoTix.DirectoryDelete
            objDirectory.Delete(sFotoCestaAbsolutni)
        Catch ex As Exception

        End Try

        ' Emptied name and extension make NacistData find no Nahled3 file and offer the upload
        ' again; fotoverze stays, so the next upload still gets a higher version.
        DB.ExecuteCommand("UPDATE " & sTable & " SET fotonazev = '', fotopripona = '' WHERE id = @id", "", {New SqlParameter("@id", CInt(sID))})

        Response.Redirect("/zaznamid-" & sAktualitaID & "-" & sID & sAdresaSave)
    End Sub

    Sub UlozitZaznam()
        ' Only the current language's description column is written; the other languages' texts
        ' are left as they are.
        DB.ExecuteCommand("UPDATE " & sTable & " SET popis" & _Language & " = @popis, foto_umisteni = @umisteni WHERE id = @id", "", {
                          New SqlParameter("@popis", txtPopis.Text),
                          New SqlParameter("@umisteni", CInt(ddFoto_umisteni.SelectedItem.Value)),
                          New SqlParameter("@id", CInt(sID))})
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        UlozitZaznam()
        Response.Redirect("/id-" & sAktualitaID & sAdresaStorno & "#fotogalerie")
    End Sub

    Private Sub cmdStorno_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdStorno.Click
        Response.Redirect("/id-" & sAktualitaID & sAdresaStorno & "#fotogalerie")
    End Sub

End Class
