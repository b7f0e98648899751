Imports System.IO
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports Telerik.Web

Partial Public Class UvodniStrana_Slider_Upravit
    Inherits System.Web.UI.UserControl

    Public cTitle As Title
    ''' <summary>
    ''' An empty value means a new record. UlozitZaznam fills it after the insert, and Page_Load
    ''' fills it from the query string.
    ''' </summary>
    Public sID As String
    Public sAdresaSave As String = "/Uvodni-strana-slider-upravit.html"
    Public sAdresaStorno As String = "/Uvodni-strana-slider.html"
    Public sTable As String = "[uvodni-strana].[slider]"
    Public bShowLocalization As Boolean = True
    'Soubor
    Private sFotoCestaRelativni As String = Properties._PathFotoRelative & "/Uvodni-strana/Slider"
    ''' <summary>
    ''' These base folders are fields, so a new control instance sets them again on each request.
    ''' NacistData and the upload handler then add "\id\vN" to them in place.
    ''' </summary>
    Private sFotoCestaAbsolutni As String = Properties._PathFoto & "\Uvodni-strana\Slider"
    ''' <summary>
    ''' When true, each upload goes into a new v-numbered subfolder, so earlier versions stay on
    ''' disk.
    ''' </summary>
    Public bPovolitVerzeFotografii As Boolean = True

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        cmdSave.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání záznamu...');")
        cmdStorno.Attributes.Add("onclick", "ShowPopInfo('Probíhá načítání stránky...');")

        ' cTitle is used without a null check, so the host page must assign it before Load.
        cTitle._Nadpis("Slider")

        Dim cLocalize As New ZenvoTix.Localize
        cLocalize.RadAsyncUpload(cmdFoto)
        cmdFoto.OnClientFilesUploaded = "fUploaded"
        cmdFoto.AllowedFileExtensions = New String() {".jpg", ".png"}
        cmdFoto.Width = Unit.Pixel(50)

        ' This runs before sID is read from the query string. If the host has not set sID, the
        ' photo controls start hidden. NacistData shows them again when a stored image exists.
        If sID = "" Then
            lblFoto.Visible = False
            cmdFotoDelete.Visible = False
        End If

        'Zjišítní zda se jedná o stránku nového nebo editačního záznamu
        Dim iID As Long
        ' Only an id that parses as a Long is used, and it is stored in normalised form, so "007"
        ' becomes "7". A non-numeric id such as "abc" falls to the new-record branch.
        If Request.QueryString("id") <> "" AndAlso Long.TryParse(Request.QueryString("id"), iID) Then
            sID = iID.ToString()
            lblCaption.Text = "Upravit snímek"
            cTitle._Podnadpis("Upravit snímek")
        Else
            lblCaption.Text = "Nový snímek"
            cTitle._Podnadpis("Nový snímek")
            chkZobrazit.Checked = True
        End If

        ' The combo items are added only on the first request. Adding them again on a postback
        ' would repeat them next to the ones view state restores.
        If Not IsPostBack Then
            NacistRozbalovaciSeznam()
            NacistData()
        End If

        txtNadpis.Focus()

    End Sub

    Public Sub NacistRozbalovaciSeznam()

        ' The values "0" and "1" are what gets stored in istexttop. NacistData selects by that
        ' value, and UlozitZaznam writes it back.
        ddIstexttop.Items.Add(New Telerik.Web.UI.RadComboBoxItem("Nahoře", "0"))
        ddIstexttop.Items.Add(New Telerik.Web.UI.RadComboBoxItem("Dole", "1"))

    End Sub

    Public Sub NacistData()

        If sID = "" Then
            ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
        Else

            Dim cTable As DataTable = DB.ExecuteSelectCommand("SELECT * FROM " & sTable & " WHERE id = '" & sID & "'", "")
            If cTable.Rows.Count = 0 Then Exit Sub
            Dim row As DataRow = cTable.Rows(0)

            txtNadpis.Text = row("nadpis" & Properties._Language)
            ddIstexttop.SelectedValue = row("istexttop")
            chkZobrazit.Checked = row("zobrazit" & Properties._Language)

            If bPovolitVerzeFotografii = True Then
                ' For example, with sID "5" and fotoverze 3, the folders become ...\Slider\5\v3
                ' and .../Slider/5/v3.
                sFotoCestaAbsolutni &= "\" & sID & "\v" & row("fotoverze")
                sFotoCestaRelativni &= "/" & sID & "/v" & row("fotoverze")
            End If

            ' The check looks for the Nahled1 file, but the page shows the Nahled2 copy. While an
            ' image exists the uploader is hidden, so the user has to delete the image before
            ' uploading another.
            If File.Exists(sFotoCestaAbsolutni & "\Nahled1\" & row("fotonazev") & row("fotopripona")) Then
                lblFoto.Text = "<img src=""" & Server.HtmlEncode(sFotoCestaRelativni & "/Nahled2/" & row("fotonazev").ToString() & row("fotopripona").ToString()) & """ alt=""" & Server.HtmlEncode(row("fotonazev").ToString()) & """ />"
                cmdFoto.Visible = False
                lblFoto.Visible = True
                cmdFotoDelete.Visible = True
            Else
                lblFoto.Visible = False
                cmdFotoDelete.Visible = False
            End If

            If Properties._Language <> "cz" Then
                'Prekladovy stylitik
                lblNadpis.Text = row("nadpiscz")
            Else
                ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
            End If

        End If

    End Sub

    Private Sub cmdFoto_FileUploaded(sender As Object, e As Telerik.Web.UI.FileUploadedEventArgs) Handles cmdFoto.FileUploaded

        ' Saving first makes sure a new record has an sID before the folders and updates below use
        ' it.
        UlozitZaznam()

        ' Each file starts from the same folder, so its version folder is not appended to the last one's.
        Dim sZakladAbsolutni As String = sFotoCestaAbsolutni, sZakladRelativni As String = sFotoCestaRelativni
        For n As Int16 = 0 To cmdFoto.UploadedFiles.Count - 1
            sFotoCestaAbsolutni = sZakladAbsolutni
            sFotoCestaRelativni = sZakladRelativni
            Dim cDocument As ZenvoTix.Document = New ZenvoTix.Document
            Dim sNazevSouboru As String = cDocument.OdstranitDiakritiku(IO.Path.GetFileNameWithoutExtension(cmdFoto.UploadedFiles(n).FileName), "-")
            Dim sPripona As String = IO.Path.GetExtension(cmdFoto.UploadedFiles(n).FileName)

            If bPovolitVerzeFotografii = True Then
                'Zjistění aktuální verze fotografie
                Dim cTable As DataTable = DB.ExecuteSelectCommand("SELECT fotoverze FROM " & sTable & " WHERE id = '" & sID & "'", "")
                If cTable.Rows.Count > 0 Then
                    Dim row As DataRow = cTable.Rows(0)

                    ' A stored version of 0 becomes 1, otherwise the version grows by one, so 3
                    ' becomes 4. The new value is written back before any file is saved.
                    If row("fotoverze") = 0 Then
                        row("fotoverze") = 1
                    Else
                        row("fotoverze") += 1
                    End If

                    sFotoCestaAbsolutni &= "\" & sID & "\v" & row("fotoverze")
                    sFotoCestaRelativni &= "/" & sID & "/v" & row("fotoverze")
                    DB.ExecuteCommand("UPDATE " & sTable & " SET fotoverze = " & row("fotoverze") & " WHERE id = '" & sID & "'", "")

                End If
            End If

            ' CreateDirectory does nothing when the folder already exists.
            System.IO.Directory.CreateDirectory(sFotoCestaAbsolutni)

            ' The upload is always stored as "original" plus its extension. Both SaveFoto calls
            ' read that file and write the cleaned name into Nahled1 and Nahled2.
            cmdFoto.UploadedFiles(n).SaveAs(sFotoCestaAbsolutni & "\original" & sPripona)

            'Ořezání fotografie
            Dim cImages As New ZenvoTix.Images.Images
            cImages.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled1", "original" & sPripona, sNazevSouboru, 1920, 0, 80, sPripona)
            cImages.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled2", "original" & sPripona, sNazevSouboru, 250, 0, 80, sPripona)

            'Ulož název a příponu
            DB.ExecuteCommand("UPDATE " & sTable & " SET fotonazev = '" & Replace(sNazevSouboru, "'", "''") & "', fotopripona = '" & Replace(sPripona, "'", "''") & "' WHERE id = '" & sID & "'", "")

        Next
        ' With sID "5", this goes to "/id-5/Uvodni-strana-slider-upravit.html", so a new record
        ' reopens in edit mode.
        Response.Redirect("/id-" & sID & sAdresaSave)

    End Sub

    Private Sub cmdFotoDelete_Click(sender As Object, e As EventArgs) Handles cmdFotoDelete.Click

        ' The form fields are stored first; for a new record this also creates the row.
        UlozitZaznam()

        Try
            Dim cDirectory As New ZenvoTix.DirectoryDelete
            ' On a postback NacistData has not run, so the path is still the base folder. Deleting
            ' the id folder removes every version. Any error is ignored, so the name columns are
            ' still cleared.
            cDirectory.Delete(sFotoCestaAbsolutni & "\" & sID)
        Catch ex As Exception

        End Try
        ' Empty name columns make the File.Exists check in NacistData fail, so the uploader shows
        ' again.
        DB.ExecuteCommand("UPDATE " & sTable & " SET fotonazev = '', fotopripona = '' WHERE id = '" & sID & "'", "")

        Response.Redirect("/id-" & sID & sAdresaSave)

    End Sub

    Public Sub UlozitZaznam()

        'nové ID
        If sID = "" Then
            Dim iSort As Short = 1
            Dim cTable As DataTable = DB.ExecuteSelectCommand("SELECT max(sort) FROM " & sTable, "")
            Try
                ' The new row sorts after the current maximum. If reading or adding fails, iSort
                ' stays 1.
                iSort = cTable.Rows(0).Item(0) + 1
            Catch ex As Exception
            End Try

            DB.ExecuteCommand("INSERT INTO " & sTable & " (sort) VALUES (" & iSort & ")", "")

            ' The new record's id is taken as the largest id in the table once the insert is done.
            cTable = DB.ExecuteSelectCommand("SELECT max(id) FROM " & sTable, "")
            sID = cTable.Rows(0).Item(0)
        End If

        ' The checkbox state is written as the text "True" or "False".
        DB.ExecuteCommand("UPDATE " & sTable & " SET nadpis" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtNadpis.Text) & "', istexttop = '" & ddIstexttop.SelectedItem.Value & "', zobrazit" & Properties._Language & " = '" & chkZobrazit.Checked & "' WHERE id = " & sID, "")

    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        UlozitZaznam()
        ' Save returns to the list page. Storno goes to the same page without saving.
        Response.Redirect(sAdresaStorno)
    End Sub

    Private Sub cmdStorno_Click(sender As Object, e As EventArgs) Handles cmdStorno.Click
        Response.Redirect(sAdresaStorno)
    End Sub

End Class
