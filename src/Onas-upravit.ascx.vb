Imports System.IO
Imports System.Web.UI.WebControls

Partial Public Class Onas_Upravit
    Inherits System.Web.UI.UserControl

    ' Page info
    Public cTitle As Title

    Public sStrankaID As String = "400"
    ''' <summary>
    ''' Record id from the "id" query string. Empty means a new record: UlozitZaznam inserts the row
    ''' on the first save and fills this field, and the photo paths and redirects are built from it
    ''' afterwards.
    ''' </summary>
    Public sID As String
    ''' <summary>
    ''' Appended after "/id-" &amp; sID so that a photo action reloads the same record. For example,
    ''' id 7 gives "/id-7/Onas-upravit.html".
    ''' </summary>
    Public sAdresaSave As String = "/Onas-upravit.html"
    ''' <summary>
    ''' Target of both the save button and the cancel button.
    ''' </summary>
    Public sAdresaStorno As String = "/Onas-seznam.html"
    ''' <summary>
    ''' Concatenated into every SQL statement of the control, so any table with the same columns
    ''' works here.
    ''' </summary>
    Public sTable As String = "[o-nas].[list]"
    Public bShowLocalization As Boolean = True

    ' Fotografie
    Dim sFotoCestaRelativni As String = Properties._PathFotoRelative & "/O-nas"
    ''' <summary>
    ''' Folder layout used by the handlers and NacistData is base\&lt;id&gt;\&lt;slot
    ''' 01-03&gt;\v&lt;version&gt;\Nahled1|Nahled2|Nahled3. The upload handlers append id, slot and
    ''' version to this field, so its value changes during a request. sFotoCestaRelativni is the
    ''' matching URL form used for img tags.
    ''' </summary>
    Dim sFotoCestaAbsolutni As String = Properties._PathFoto & "\O-nas"
    ''' <summary>
    ''' When True, each upload increments the slot's version counter in the database and writes into
    ''' a fresh v&lt;n&gt; folder. When False the files are written straight into the base folder,
    ''' without id or slot subfolders.
    ''' </summary>
    Public bPovolitVerzeFotografii As Boolean = True

    ''' <summary>
    ''' Runs on every request, postbacks included, and Load fires before the control event handlers.
    ''' The upload setup and the checked sID are therefore ready when the FileUploaded and Click
    ''' handlers run.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Validations
        cmdSave.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání záznamu...');")


        ' Page info
        cTitle._Nadpis("O nás")

        ' Obrázky
        ' Localizace
        Dim cLocalize As New ZenvoTix.Localize
        ' All three upload controls get the same setup. The browser callback fUploaded runs after
        ' a file arrives, and only .jpg and .png files are offered.
        cLocalize.RadAsyncUpload(cmdFoto1)
        cmdFoto1.OnClientFilesUploaded = "fUploaded"
        cmdFoto1.AllowedFileExtensions = {".jpg", ".png"}
        cmdFoto1.Width = Unit.Pixel(50)
        cLocalize.RadAsyncUpload(cmdFoto2)
        cmdFoto2.OnClientFilesUploaded = "fUploaded"
        cmdFoto2.AllowedFileExtensions = {".jpg", ".png"}
        cmdFoto2.Width = Unit.Pixel(50)
        cLocalize.RadAsyncUpload(cmdFoto3)
        cmdFoto3.OnClientFilesUploaded = "fUploaded"
        cmdFoto3.AllowedFileExtensions = {".jpg", ".png"}
        cmdFoto3.Width = Unit.Pixel(50)
        ' Fotografie


        Me.sID = Request.QueryString("id")

        ' Identifikátor záznamu musí být číslo
        Dim nID As Long
        ' A non-numeric id such as "abc" is reset to empty, so the page treats the request as a
        ' new record instead of putting the text into queries.
        If Me.sID <> "" AndAlso Not Long.TryParse(Me.sID, nID) Then Me.sID = ""

        Me.lblBC.Text = "<a href=""/Onas-seznam.html"">O nás</a>"

        ' An id of "0" is also treated as a new record.
        If Me.sID = "0" Then Me.sID = ""

        ' Načtení obrázků
        If Me.sID = "" Then
            ' A new record has no folder yet, so previews and delete buttons are hidden and only
            ' the upload controls remain.
            Me.lblFoto1.Visible = False
            Me.cmdFoto1Delete.Visible = False
            Me.lblFoto2.Visible = False
            Me.cmdFoto2Delete.Visible = False
            Me.lblFoto3.Visible = False
            Me.cmdFoto3Delete.Visible = False
        End If

        If Me.sID <> "" Then
            ' Only reached when the id passed the numeric check, so this assigns the same value
            ' again.
            Me.sID = Request.QueryString("id")
            Me.lblCaption.Text = "O nás"
            ' Titulek článku
            cTitle._Podnadpis("upravit")
        Else
            Me.lblCaption.Text = "O nás"
            cTitle._Podnadpis("nový článek")
            ' Titulek článku
            Me.lblBC.Text &= "➞ Nový článek"

            ' New records start as visible; existing ones take the flag from the database in
            ' NacistData.
            Me.chkZobrazit.Checked = True
        End If

        ' Naplění selectoru pro umístění fotografií
        If Not IsPostBack Then
            ' The combo boxes must be filled before NacistData, so that the SelectedValue it
            ' assigns matches an existing item. Both run only on the first request, so values
            ' posted back by the user are not overwritten.
            UmisteniFotografie()
            NacistData()
        End If

        Me.txtNadpis.Focus()
    End Sub

    Sub UmisteniFotografie()
        ' Naplění selectoru pro umístění fotografií
        Dim cFotoUmisteni As New ZenvoTix.Foto_umisteni
        cFotoUmisteni.NaplnitRozbalovaciSeznam(ddFoto_umisteni1)
        cFotoUmisteni.NaplnitRozbalovaciSeznam(ddFoto_umisteni2)
        cFotoUmisteni.NaplnitRozbalovaciSeznam(ddFoto_umisteni3)
    End Sub

    ''' <summary>
    ''' Reads the record's row and fills the editors for the current language. It then extends the
    ''' breadcrumb, shows the Czech text for comparison in other languages and sets up the three
    ''' photo slots.
    ''' </summary>
    Sub NacistData()
        ' Načtení dat
        Dim dt As DataTable
        Dim dr As DataRow

        ' A new record has nothing to load, so the localization labels are hidden by a client
        ' script and the method returns.
        If Me.sID = "" Then Me.ajax.ResponseScripts.Add("$('.label-localize').css('display','none');") : Exit Sub

        dt = DB.ExecuteSelectCommand("SELECT * FROM " & sTable & " WHERE id = '" & Me.sID & "'", "")

        ' With no matching row the editors keep their defaults.
        If dt.Rows.Count = 0 Then Exit Sub

        dr = dt.Rows(0)
        ' Column names carry a language suffix: with language "cz", "nadpis" becomes "nadpiscz".
        ' Only the current language's columns are edited.
        Me.txtNadpis.Text = dr("nadpis" & Properties._Language)
        txtPopis.Text = dr("text" & Properties._Language)
        Me.ddFoto_umisteni1.SelectedValue = dr("foto_umisteni1")
        Me.ddFoto_umisteni2.SelectedValue = dr("foto_umisteni2")
        Me.ddFoto_umisteni3.SelectedValue = dr("foto_umisteni3")
        Me.chkZobrazit.Checked = dr("zobrazit" & Properties._Language)

        ' Titulek článku
        If Me.txtNadpis.Text <> "" Then
            ' The breadcrumb uses the current-language title and falls back to the Czech title
            ' when that is empty.
            Me.lblBC.Text &= "➞ " & Me.txtNadpis.Text
        Else
            Me.lblBC.Text &= "➞ " & dr("nadpiscz")
        End If

        ' Localization
        If Properties._Language <> "cz" Then
            ' Outside Czech the Czech title and text are shown read-only as a reference; in Czech
            ' these labels are hidden instead.
            Me.lblNadpis.Text = dr("nadpiscz")
            Me.lblText.Text = dr("textcz")
        Else
            Me.ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
        End If

        ' Načtení fotek
        If File.Exists(sFotoCestaAbsolutni & "\" & sID & "\01\v" & dr("foto1verze") & "\Nahled1\" & dr("foto1nazev") & dr("foto1pripona")) Then
            Me.lblFoto1.Text = "<img src=""" & sFotoCestaRelativni & "/" & sID & "/01/v" & dr("foto1verze") & "/Nahled2/" & dr("foto1nazev") & dr("foto1pripona") & """ alt=""" & dr("foto1nazev") & """ />"
            Me.cmdFoto1.Visible = False
            Me.lblFoto1.Visible = True
            Me.cmdFoto1Delete.Visible = True
        Else
            ' After a delete the name columns are empty, so the path ends at a folder, the check
            ' fails and the upload control shows again.
            Me.lblFoto1.Visible = False
            Me.cmdFoto1Delete.Visible = False
        End If
        '----------------------
        If File.Exists(sFotoCestaAbsolutni & "\" & sID & "\02\v" & dr("foto2verze") & "\Nahled1\" & dr("foto2nazev") & dr("foto2pripona")) Then
            Me.lblFoto2.Text = "<img src=""" & sFotoCestaRelativni & "/" & sID & "/02/v" & dr("foto2verze") & "/Nahled2/" & dr("foto2nazev") & dr("foto2pripona") & """ alt=""" & dr("foto2nazev") & """ />"
            Me.cmdFoto2.Visible = False
            Me.lblFoto2.Visible = True
            Me.cmdFoto2Delete.Visible = True
        Else
            Me.lblFoto2.Visible = False
            Me.cmdFoto2Delete.Visible = False
        End If
        '----------------------
        If File.Exists(sFotoCestaAbsolutni & "\" & sID & "\03\v" & dr("foto3verze") & "\Nahled1\" & dr("foto3nazev") & dr("foto3pripona")) Then
            Me.lblFoto3.Text = "<img src=""" & sFotoCestaRelativni & "/" & sID & "/03/v" & dr("foto3verze") & "/Nahled2/" & dr("foto3nazev") & dr("foto3pripona") & """ alt=""" & dr("foto3nazev") & """ />"
            Me.cmdFoto3.Visible = False
            Me.lblFoto3.Visible = True
            Me.cmdFoto3Delete.Visible = True
        Else
            Me.lblFoto3.Visible = False
            Me.cmdFoto3Delete.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Saves the form first, so a new record gets its id before the id is used in folder paths and
    ''' UPDATE statements, and the typed text is not lost on redirect.
    ''' </summary>
    Private Sub cmdFoto1_FileUploaded(sender As Object, e As Telerik.Web.UI.FileUploadedEventArgs) Handles cmdFoto1.FileUploaded
        UlozitZaznam()

        Dim sFileName As String
        Dim sFilePripona As String
        Dim dt As DataTable
        Dim dr As DataRow
        Dim cImage As ZenvoTix.Images.Images

        ' Each file starts from the same folder, so its version folder is not appended to the last one's.
        Dim sZakladAbsolutni As String = sFotoCestaAbsolutni, sZakladRelativni As String = sFotoCestaRelativni
        For i As Int16 = 0 To Me.cmdFoto1.UploadedFiles.Count - 1
            sFotoCestaAbsolutni = sZakladAbsolutni
            sFotoCestaRelativni = sZakladRelativni
            Dim cDoc As New ZenvoTix.Document
            ' Diacritics are stripped from the base name with "-" passed as the second argument.
            ' The extension is taken separately from the original name and kept as is.
            sFileName = cDoc.OdstranitDiakritiku(IO.Path.GetFileNameWithoutExtension(Me.cmdFoto1.UploadedFiles(i).FileName), "-")
            sFilePripona = IO.Path.GetExtension(Me.cmdFoto1.UploadedFiles(i).FileName)

            If bPovolitVerzeFotografii = True Then
                dt = DB.ExecuteSelectCommand("SELECT foto1verze FROM " & sTable & " WHERE id = '" & sID & "'", "")
                If dt.Rows.Count > 0 Then
                    dr = dt.Rows(0)
                    ' Both branches raise the counter by one (0 becomes 1, 2 becomes 3). Only the
                    ' local DataRow changes here; the UPDATE below stores the new value. Each file
                    ' of a multi-file upload gets its own version, and the database names end up
                    ' holding the last file.
                    If dr("foto1verze") = 0 Then
                        dr("foto1verze") = 1
                    Else
                        dr("foto1verze") += 1
                    End If
                    'ulozit verzi
                    sFotoCestaAbsolutni &= "\" & sID & "\01\v" & dr("foto1verze")
                    sFotoCestaRelativni &= "/" & sID & "/01/v" & dr("foto1verze")
                    'upravit zaznam v databazi
                    DB.ExecuteCommand("UPDATE " & sTable & " SET foto1verze = " & dr("foto1verze") & " WHERE id = '" & Me.sID & "'", "")
                End If
            End If

            ' Creates every missing folder on the path, including id and slot.
            IO.Directory.CreateDirectory(Me.sFotoCestaAbsolutni)
            ' The upload is stored as "original" plus its extension, and the three copies in
            ' Nahled1, Nahled2 and Nahled3 are produced from that file. The copies differ only in
            ' the numbers 1300, 250 and 600 passed for each.
            cmdFoto1.UploadedFiles(i).SaveAs(sFotoCestaAbsolutni & "\original" & sFilePripona)
            cImage = New ZenvoTix.Images.Images
            cImage.SaveFoto(Me.sFotoCestaAbsolutni, Me.sFotoCestaAbsolutni & "\Nahled1", "original" & sFilePripona, sFileName, 1300, 0, 80, sFilePripona)
            cImage.SaveFoto(Me.sFotoCestaAbsolutni, Me.sFotoCestaAbsolutni & "\Nahled2", "original" & sFilePripona, sFileName, 250, 0, 80, sFilePripona)
            cImage.SaveFoto(Me.sFotoCestaAbsolutni, Me.sFotoCestaAbsolutni & "\Nahled3", "original" & sFilePripona, sFileName, 600, 0, 80, sFilePripona)
            ' Name and extension are written with single quotes doubled so they stay inside the
            ' SQL string literals. NacistData rebuilds the file paths from these two columns.
            DB.ExecuteCommand("UPDATE " & sTable & " SET foto1nazev = '" & sFileName.Replace("'", "''") & "', foto1pripona = '" & sFilePripona.Replace("'", "''") & "' WHERE id = '" & sID & "'", "")
        Next

        ' Reloads the page on the saved record, so a new record now has its id in the URL.
        ' Response.Redirect ends the request here.
        Response.Redirect("/id-" & Me.sID & Me.sAdresaSave)
    End Sub


    ''' <summary>
    ''' Saves the form, then removes the whole slot folder with all its versions. Errors from the
    ''' delete are swallowed so the database columns are cleared even if the folder is already gone.
    ''' The version counter is not reset, so the next upload continues the numbering.
    ''' </summary>
    Private Sub cmdFoto1Delete_Click(sender As Object, e As EventArgs) Handles cmdFoto1Delete.Click
        UlozitZaznam()

        Try
            Dim dc As New ZenvoTix.DirectoryDelete
            dc.Delete(sFotoCestaAbsolutni & "\" & Me.sID & "\01")
        Catch ex As Exception

        End Try

        DB.ExecuteCommand("UPDATE " & sTable & " SET foto1nazev = '', foto1pripona = '' WHERE id = '" & sID & "'", "")

        Response.Redirect("/id-" & Me.sID & Me.sAdresaSave)
    End Sub


    ''' <summary>
    ''' Same flow as slot 1, using the foto2 columns and the 02 folder.
    ''' </summary>
    Private Sub cmdFoto2_FileUploaded(sender As Object, e As Telerik.Web.UI.FileUploadedEventArgs) Handles cmdFoto2.FileUploaded
        UlozitZaznam()

        Dim sFileName As String
        Dim sFilePripona As String
        Dim dt As DataTable
        Dim dr As DataRow
        Dim cImage As ZenvoTix.Images.Images

        ' Each file starts from the same folder, so its version folder is not appended to the last one's.
        Dim sZakladAbsolutni As String = sFotoCestaAbsolutni, sZakladRelativni As String = sFotoCestaRelativni
        For i As Int16 = 0 To Me.cmdFoto2.UploadedFiles.Count - 1
            sFotoCestaAbsolutni = sZakladAbsolutni
            sFotoCestaRelativni = sZakladRelativni
            Dim cDoc As New ZenvoTix.Document
            sFileName = cDoc.OdstranitDiakritiku(IO.Path.GetFileNameWithoutExtension(Me.cmdFoto2.UploadedFiles(i).FileName), "-")
            sFilePripona = IO.Path.GetExtension(Me.cmdFoto2.UploadedFiles(i).FileName)

            If bPovolitVerzeFotografii = True Then
                dt = DB.ExecuteSelectCommand("SELECT foto2verze FROM " & sTable & " WHERE id = '" & sID & "'", "")
                If dt.Rows.Count > 0 Then

                    dr = dt.Rows(0)
                    If dr("foto2verze") = 0 Then
                        dr("foto2verze") = 1
                    Else
                        dr("foto2verze") += 1
                    End If
                    'ulozit verzi
                    sFotoCestaAbsolutni &= "\" & sID & "\02\v" & dr("foto2verze")
                    sFotoCestaRelativni &= "/" & sID & "/02/v" & dr("foto2verze")

                    'upravit zaznam v databazi
                    DB.ExecuteCommand("UPDATE " & sTable & " SET foto2verze = " & dr("foto2verze") & " WHERE id = '" & Me.sID & "'", "")
                End If
            End If

            IO.Directory.CreateDirectory(Me.sFotoCestaAbsolutni)
            cmdFoto2.UploadedFiles(i).SaveAs(sFotoCestaAbsolutni & "\original" & sFilePripona)
            cImage = New ZenvoTix.Images.Images
            cImage.SaveFoto(Me.sFotoCestaAbsolutni, Me.sFotoCestaAbsolutni & "\Nahled1", "original" & sFilePripona, sFileName, 1300, 0, 80, sFilePripona)
            cImage.SaveFoto(Me.sFotoCestaAbsolutni, Me.sFotoCestaAbsolutni & "\Nahled2", "original" & sFilePripona, sFileName, 250, 0, 80, sFilePripona)
            cImage.SaveFoto(Me.sFotoCestaAbsolutni, Me.sFotoCestaAbsolutni & "\Nahled3", "original" & sFilePripona, sFileName, 600, 0, 80, sFilePripona)
            DB.ExecuteCommand("UPDATE " & sTable & " SET foto2nazev = '" & sFileName.Replace("'", "''") & "', foto2pripona = '" & sFilePripona.Replace("'", "''") & "' WHERE id = '" & sID & "'", "")
        Next

        Response.Redirect("/id-" & Me.sID & Me.sAdresaSave)
    End Sub


    ''' <summary>
    ''' Same as the slot 1 delete, for folder 02 and the foto2 columns.
    ''' </summary>
    Private Sub cmdFoto2Delete_Click(sender As Object, e As EventArgs) Handles cmdFoto2Delete.Click

        UlozitZaznam()

        Try
            Dim dc As New ZenvoTix.DirectoryDelete
            dc.Delete(sFotoCestaAbsolutni & "\" & Me.sID & "\02")
        Catch ex As Exception

        End Try

        DB.ExecuteCommand("UPDATE " & sTable & " SET foto2nazev = '', foto2pripona = '' WHERE id = '" & sID & "'", "")

        Response.Redirect("/id-" & Me.sID & Me.sAdresaSave)
    End Sub


    ''' <summary>
    ''' Same flow as slot 1, using the foto3 columns and the 03 folder.
    ''' </summary>
    Private Sub cmdFoto3_FileUploaded(sender As Object, e As Telerik.Web.UI.FileUploadedEventArgs) Handles cmdFoto3.FileUploaded
        UlozitZaznam()

        Dim sFileName As String
        Dim sFilePripona As String
        Dim dt As DataTable
        Dim dr As DataRow
        Dim cImage As ZenvoTix.Images.Images

        ' Each file starts from the same folder, so its version folder is not appended to the last one's.
        Dim sZakladAbsolutni As String = sFotoCestaAbsolutni, sZakladRelativni As String = sFotoCestaRelativni
        For i As Int16 = 0 To Me.cmdFoto3.UploadedFiles.Count - 1
            sFotoCestaAbsolutni = sZakladAbsolutni
            sFotoCestaRelativni = sZakladRelativni
            Dim cDoc As New ZenvoTix.Document
            sFileName = cDoc.OdstranitDiakritiku(IO.Path.GetFileNameWithoutExtension(Me.cmdFoto3.UploadedFiles(i).FileName), "-")
            sFilePripona = IO.Path.GetExtension(Me.cmdFoto3.UploadedFiles(i).FileName)

            If bPovolitVerzeFotografii = True Then
                dt = DB.ExecuteSelectCommand("SELECT foto3verze FROM " & sTable & " WHERE id = '" & sID & "'", "")
                If dt.Rows.Count > 0 Then
                    dr = dt.Rows(0)
                    If dr("foto3verze") = 0 Then
                        dr("foto3verze") = 1
                    Else
                        dr("foto3verze") += 1
                    End If
                    'ulozit verzi
                    sFotoCestaAbsolutni &= "\" & sID & "\03\v" & dr("foto3verze")
                    sFotoCestaRelativni &= "/" & sID & "/03/v" & dr("foto3verze")

                    'upravit zaznam v databazi
                    DB.ExecuteCommand("UPDATE " & sTable & " SET foto3verze = " & dr("foto3verze") & " WHERE id = '" & Me.sID & "'", "")
                End If
            End If

            IO.Directory.CreateDirectory(Me.sFotoCestaAbsolutni)
            cmdFoto3.UploadedFiles(i).SaveAs(sFotoCestaAbsolutni & "\original" & sFilePripona)
            cImage = New ZenvoTix.Images.Images
            cImage.SaveFoto(Me.sFotoCestaAbsolutni, Me.sFotoCestaAbsolutni & "\Nahled1", "original" & sFilePripona, sFileName, 1300, 0, 80, sFilePripona)
            cImage.SaveFoto(Me.sFotoCestaAbsolutni, Me.sFotoCestaAbsolutni & "\Nahled2", "original" & sFilePripona, sFileName, 250, 0, 80, sFilePripona)
            cImage.SaveFoto(Me.sFotoCestaAbsolutni, Me.sFotoCestaAbsolutni & "\Nahled3", "original" & sFilePripona, sFileName, 600, 0, 80, sFilePripona)
            DB.ExecuteCommand("UPDATE " & sTable & " SET foto3nazev = '" & sFileName.Replace("'", "''") & "', foto3pripona = '" & sFilePripona.Replace("'", "''") & "' WHERE id = '" & sID & "'", "")
        Next

        Response.Redirect("/id-" & Me.sID & Me.sAdresaSave)
    End Sub


    ''' <summary>
    ''' Same as the slot 1 delete, for folder 03 and the foto3 columns.
    ''' </summary>
    Private Sub cmdFoto3Delete_Click(sender As Object, e As EventArgs) Handles cmdFoto3Delete.Click

        UlozitZaznam()

        Try
            Dim dc As New ZenvoTix.DirectoryDelete
            dc.Delete(sFotoCestaAbsolutni & "\" & Me.sID & "\03")
        Catch ex As Exception

        End Try

        DB.ExecuteCommand("UPDATE " & sTable & " SET foto3nazev = '', foto3pripona = '' WHERE id = '" & sID & "'", "")

        Response.Redirect("/id-" & Me.sID & Me.sAdresaSave)
    End Sub

    ''' <summary>
    ''' Called first by every save and photo handler. It creates the row when sID is empty and then
    ''' writes the current form values into the current language's columns.
    ''' </summary>
    Sub UlozitZaznam()
        ' Pokud ID je prazdne, pak se jedna o vytvareni noveho zaznamu
        If Me.sID = "" Then
            Dim sort As Int16 = 1
            Dim dt As DataTable
            dt = DB.ExecuteSelectCommand("SELECT max(sort) FROM " & sTable, "")
            Try
                ' In an empty table max(sort) is DBNull, so the addition throws and sort stays 1;
                ' otherwise the new row goes one past the current maximum.
                sort = dt.Rows(0)(0) + 1
            Catch ex As Exception

            End Try
            DB.ExecuteCommand("INSERT INTO " & sTable & " (sort) VALUES (" & sort & ")", "")
            ' The largest id in the table is taken as the new row's id.
            dt = DB.ExecuteSelectCommand("SELECT max(id) FROM " & sTable, "")
            Me.sID = dt.Rows(0)(0)
        End If

        ' Only the current language's columns change, so the other translations of the record are
        ' kept. The checkbox is written as the text "True" or "False".
        DB.ExecuteCommand("UPDATE " & sTable & " SET nadpis" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(Me.txtNadpis.Text) & "', text" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtPopis.Text) & "', foto_umisteni1 = " & CisloUmisteni(Me.ddFoto_umisteni1) & ", foto_umisteni2 = " & CisloUmisteni(Me.ddFoto_umisteni2) & ", foto_umisteni3 = " & CisloUmisteni(Me.ddFoto_umisteni3) & ", zobrazit" & Properties._Language & " = '" & Me.chkZobrazit.Checked & "' WHERE id = " & Me.sID, "")
    End Sub

    ''' <summary>
    ''' Parses the selected value as an integer with invariant culture and returns it formatted
    ''' back, so only digits reach the SQL. A non-numeric value or an empty selection raises an
    ''' exception, and the save stops before the UPDATE runs.
    ''' </summary>
    Private Function CisloUmisteni(ByVal dd As Telerik.Web.UI.RadComboBox) As String
        Dim nHodnota As Long = Long.Parse(dd.SelectedItem.Value, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture)
        Return nHodnota.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function


    ''' <summary>
    ''' Saves and returns to the list, unlike the photo handlers, which stay on the record.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        UlozitZaznam()

        Response.Redirect(Me.sAdresaStorno)
    End Sub

    ''' <summary>
    ''' Leaves without saving. A row already created by an earlier photo action remains in the
    ''' table.
    ''' </summary>
    Private Sub cmdStorno_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdStorno.Click
        Response.Redirect(Me.sAdresaStorno)
    End Sub
End Class
