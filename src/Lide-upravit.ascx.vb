' Edits one contact row in the table named by sTable, in a form with a single photo. Page_Load
' reads and checks the id from the query string, and on the first request NacistData fills the
' form from that row. The save, photo upload and photo delete handlers all call UlozitZaznam
' first. It inserts a row when sID is empty and sets sID, so later folder names and updates use
' the real id. The upload handler also changes the shared photo path fields for each file it
' stores.
Imports System.Web.UI.WebControls
Imports Admin.ZenvoTix

Public Class Lide_upravit
    Inherits System.Web.UI.UserControl

    Public cTitle As Title

    Public sID As String

    ''' <summary>
    ''' The handlers that stay on this page send the user to "/id-" &amp; sID &amp; sAdresaSave,
    ''' while save and cancel go to sAdresaStorno.
    ''' </summary>
    Public sAdresaSave As String = "/Lide-upravit.html"
    Public sAdresaStorno As String = "/Lide-seznam.html"
    Public sTable As String = "[kontakt].[lide]"
    Public bShowLocalization As Boolean = True
    ''' <summary>
    ''' These are the base photo folders; a stored photo sits under base\id\v{foto1verze}\ in the
    ''' subfolders Nahled1, Nahled2 and Nahled3.
    ''' </summary>
    Private sFotoCestaRelativni As String = Properties._PathFotoRelative & "/Lide"
    Private sFotoCestaAbsolutni As String = Properties._PathFoto & "\Lide"
    ''' <summary>
    ''' When False, an upload does not change foto1verze, and the files go straight into the base
    ''' folder.
    ''' </summary>
    Public bPovolitVerzeFotografii As Boolean = True


    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        cmdSave.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání záznamu...');")

        Dim cLoc As ZenvoTix.Localize = New ZenvoTix.Localize
        cLoc.RadAsyncUpload(cmdFoto1)
        cmdFoto1.OnClientFilesUploaded = "fUploaded"
        cmdFoto1.AllowedFileExtensions = New String() {".jpg", ".png"}
        cmdFoto1.Width = Unit.Pixel(50)

        cTitle._Nadpis("Lidé")
        ' A non-numeric id such as "abc" becomes empty, and "0" is also cleared below, so both
        ' cases open the form for a new contact.
        sID = Request.QueryString("id")
        Dim iID As Integer
        If Not Integer.TryParse(sID, iID) Then sID = ""

        lblBC.Text = "<a href=""/Lide-seznam.html"">Lidé</a>"
        If sID = "0" Then sID = ""
        If sID = "" Then
            lblFoto1.Visible = False
            cmdFoto1Delete.Visible = False
            chkZobrazit.Checked = True
        End If
        If sID <> "" Then
            sID = Request.QueryString("id")
            lblCaption.Text = "Lidé - kontakt"
            cTitle._Podnadpis("upravit")
        Else
            lblCaption.Text = "Lidé - kontakt"
            cTitle._Podnadpis("nový kontakt")
            lblBC.Text &= "➞ Nový kontakt"
        End If

        ' Data loads only on the first request, so on a postback the values the user posted are
        ' not overwritten before the click handlers save them.
        If Not IsPostBack Then
            NacistData()
        End If

        txtJmeno.Focus()

    End Sub

    ''' <summary>
    ''' The localized columns are read with the current language as a suffix, for example jmenoen
    ''' when Properties._Language is "en"; email and the phone fields are shared by all languages.
    ''' </summary>
    Public Sub NacistData()

        Dim dt As DataTable
        Dim dr As DataRow

        If sID = "" Then

            ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")

        Else

            dt = DB.ExecuteSelectCommand("SELECT * FROM " & sTable & " WHERE id = '" & sID & "'", "")
            ' If no row has this id, the form stays empty.
            If dt.Rows.Count = 0 Then Exit Sub
            dr = dt.Rows(0)

            txtTitul1.Text = CType(dr("titul1" & Properties._Language), String)
            txtJmeno.Text = CType(dr("jmeno" & Properties._Language), String)
            txtTitul2.Text = CType(dr("titul2" & Properties._Language), String)
            txtEmail.Text = CType(dr("email"), String)
            txtTelefon.Text = CType(dr("telefon"), String)
            txtMobil.Text = CType(dr("mobil"), String)
            txtPoznamka.Text = CType(dr("poznamka" & Properties._Language), String)
            chkZobrazit.Checked = CType(dr("zobrazit" & Properties._Language), Boolean)

            ' The breadcrumb falls back to the jmenocz value when the name in the current language
            ' is empty.
            If txtJmeno.Text <> "" Then
                lblBC.Text &= "➞ " & txtJmeno.Text
            Else
                lblBC.Text &= "➞ " & dr("jmenocz")
            End If


            ' In a language other than cz, the cz name is shown beside the field for reference;
            ' otherwise the localize labels are hidden.
            If Properties._Language <> "cz" Then
                lblJmeno.Text = CType(dr("jmenocz"), String)
            Else
                ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
            End If


            ' The preview is shown only if the Nahled1 file exists, while the img tag points to
            ' the Nahled2 copy; the upload control is then hidden, so only one photo is kept.
            If IO.File.Exists(sFotoCestaAbsolutni & "\" & sID & "\v" & dr("foto1verze") & "\Nahled1\" & dr("foto1nazev") & dr("foto1pripona")) Then
                lblFoto1.Text = "<img src=""" & sFotoCestaRelativni & "/" & sID & "/v" & dr("foto1verze") & "/Nahled2/" & dr("foto1nazev") & dr("foto1pripona") & """ alt=""" & dr("foto1nazev") & """ />"
                cmdFoto1.Visible = False
                lblFoto1.Visible = True
                cmdFoto1Delete.Visible = True
            Else
                lblFoto1.Visible = False
                cmdFoto1Delete.Visible = False
            End If

        End If

    End Sub


    Private Sub cmdFoto1_FileUploaded(sender As Object, e As Telerik.Web.UI.FileUploadedEventArgs) Handles cmdFoto1.FileUploaded

        ' The record is saved first, so a new contact has an id before any folders or updates use
        ' it.
        UlozitZaznam()

        Dim i As Int16
        ' Each file starts from the same folder, so its version folder is not appended to the last one's.
        Dim sZakladAbsolutni As String = sFotoCestaAbsolutni, sZakladRelativni As String = sFotoCestaRelativni
        For i = 0 To cmdFoto1.UploadedFiles.Count - 1
            sFotoCestaAbsolutni = sZakladAbsolutni
            sFotoCestaRelativni = sZakladRelativni

            Dim oDocument As ZenvoTix.Document = New ZenvoTix.Document
            Dim sName As String = oDocument.OdstranitDiakritiku(System.IO.Path.GetFileNameWithoutExtension(cmdFoto1.UploadedFiles(i).FileName), "-")
            Dim sExtension As String = System.IO.Path.GetExtension(cmdFoto1.UploadedFiles(i).FileName)

            ' Each file raises the stored version, for example 0 to 1 or 3 to 4, and is written to
            ' a new folder such as base\42\v4, so older versions stay on disk.
            If bPovolitVerzeFotografii Then
                Dim dtV As DataTable = DB.ExecuteSelectCommand("SELECT foto1verze FROM " & sTable & " WHERE id = '" & sID & "'", "")
                If dtV.Rows.Count > 0 Then
                    Dim drV As DataRow = dtV.Rows(0)
                    If drV("foto1verze") = 0 Then
                        drV("foto1verze") = 1
                    Else
                        drV("foto1verze") += 1
                    End If
                    sFotoCestaAbsolutni &= "\" & sID & "\v" & drV("foto1verze")
                    sFotoCestaRelativni &= "/" & sID & "/v" & drV("foto1verze")
                    DB.ExecuteCommand("UPDATE " & sTable & " SET foto1verze = " & drV("foto1verze") & " WHERE id = '" & sID & "'", "")
                End If
            End If

            ' CreateDirectory also creates any missing parent folders, such as the id folder on
            ' the first upload.
            System.IO.Directory.CreateDirectory(sFotoCestaAbsolutni)
            ' The upload is kept as "original" plus its extension, and three copies with different
            ' numeric arguments are made from it into Nahled1, Nahled2 and Nahled3.
            cmdFoto1.UploadedFiles(i).SaveAs(sFotoCestaAbsolutni & "\original" & sExtension)
                Dim oImage As ZenvoTix.Images.Images = New ZenvoTix.Images.Images
                oImage.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled1", "original" & sExtension, sName, 0, 250, 80, sExtension)
                oImage.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled2", "original" & sExtension, sName, 250, 0, 80, sExtension)
                oImage.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled3", "original" & sExtension, sName, 600, 0, 80, sExtension)

                ' Apostrophes in the name are doubled before it goes into the SQL literal.
                DB.ExecuteCommand("UPDATE " & sTable & " SET foto1nazev = '" & Replace(sName, "'", "''") & "', foto1pripona = '" & Replace(sExtension, "'", "''") & "' WHERE id = '" & sID & "'", "")

        Next i
        ' For id 42 this goes to "/id-42/Lide-upravit.html".
        Response.Redirect("/id-" & sID & sAdresaSave)

    End Sub


    Private Sub cmdFoto1Delete_Click(sender As Object, e As EventArgs) Handles cmdFoto1Delete.Click

        UlozitZaznam()

        Try
            Dim oDelete As ZenvoTix.DirectoryDelete = New ZenvoTix.DirectoryDelete
            ' The whole id folder is removed, with every version in it, and any error while
            ' deleting is ignored.
            oDelete.Delete(sFotoCestaAbsolutni & "\" & sID)
        Catch ex As Exception
        End Try

        ' With the name and extension empty, the next load finds no preview file and does not show
        ' the photo.
        DB.ExecuteCommand("UPDATE " & sTable & " SET foto1nazev = '', foto1pripona = '' WHERE id = '" & sID & "'", "")
        Response.Redirect("/id-" & sID & sAdresaSave)

    End Sub

    Public Sub UlozitZaznam()

        ' A new row gets sort = max(sort) + 1; if reading or converting that value fails, the
        ' exception is swallowed and sort stays 1.
        If sID = "" Then
            Dim iSort As Int16 = 1
            Dim dtS As DataTable = DB.ExecuteSelectCommand("SELECT max(sort) FROM " & sTable, "")
            Try
                iSort = CType(dtS.Rows(0)(0) + 1, Int16)
            Catch ex As Exception
            End Try
            DB.ExecuteCommand("INSERT INTO " & sTable & " (typ, sort) VALUES (0, " & iSort & ")", "")
            ' The new id is taken as max(id) straight after the insert.
            dtS = DB.ExecuteSelectCommand("SELECT max(id) FROM " & sTable, "")
            sID = dtS.Rows(0)(0)
        End If

        ' The text boxes are written to the language-suffixed columns, and the checkbox is written
        ' as the text of its Boolean value.
        DB.ExecuteCommand("UPDATE " & sTable & " SET titul1" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtTitul1.Text) & "', jmeno" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtJmeno.Text) & "', titul2" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtTitul2.Text) & "', email = '" & Docs._PrevestTextNaBezpecny(txtEmail.Text) & "', telefon = '" & Docs._PrevestTextNaBezpecny(txtTelefon.Text) & "', mobil = '" & Docs._PrevestTextNaBezpecny(txtMobil.Text) & "', poznamka" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtPoznamka.Text) & "', zobrazit" & Properties._Language & " = '" & chkZobrazit.Checked & "' WHERE id = " & sID, "")

    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        UlozitZaznam()
        Response.Redirect(sAdresaStorno)
    End Sub

    ''' <summary>
    ''' Cancel leaves without saving anything.
    ''' </summary>
    Private Sub cmdStorno_Click(sender As Object, e As EventArgs) Handles cmdStorno.Click
        Response.Redirect(sAdresaStorno)
    End Sub

End Class
