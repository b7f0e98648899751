Imports Telerik.Web.UI
Imports CKEditor.NET
Imports System.IO
Imports System.Web.UI

''' <summary>
''' Edit form for one news record. On the first request it loads the record into the controls. It
''' rebuilds the photo gallery list on every request. Every upload and delete handler first saves
''' the form through UlozitZaznam, which creates the row if needed, and then redirects so that
''' Page_Load draws the updated state.
''' </summary>
Public Class Aktuality_Upravit
    Inherits System.Web.UI.UserControl

#Region "Variables"

    ''' <summary>
    ''' Page_Load calls methods on this object straight away, so the hosting page must assign it
    ''' before the Load event fires.
    ''' </summary>
    Public cTitle As Title
    ''' <summary>
    ''' Page id passed with the record id to Links.LoadLink and Links.SaveLink. It goes through
    ''' CInt, so it must stay a numeric string.
    ''' </summary>
    Public sStrankaID As String = "100"
    ''' <summary>
    ''' Record id from the query string. Empty means a new record, until UlozitZaznam inserts a row
    ''' and stores its id here. The later SQL statements and folder paths are all built from this
    ''' value.
    ''' </summary>
    Public sID As String
    ''' <summary>
    ''' Suffix placed after "/id-&lt;sID&gt;" in the redirects of the main photo and file handlers.
    ''' For example, id 42 gives "/id-42/Aktuality-upravit.html".
    ''' </summary>
    Public sAdresaSave As String = "/Aktuality-upravit.html"
    ''' <summary>
    ''' Used as is, with no id, by both the save and cancel buttons.
    ''' </summary>
    Public sAdresaStorno As String = "/Aktuality-seznam.html"
    ''' <summary>
    ''' Suffix used only by the redirect after a gallery upload.
    ''' </summary>
    Public sAdresaZaznam As String = "/Aktuality-upravit.html"
    ''' <summary>
    ''' Gallery link target: "/zaznamid-&lt;record id&gt;-&lt;photo id&gt;" plus this suffix. For
    ''' example, record 42 and photo 7 give "/zaznamid-42-7/Aktuality-foto-upravit.html".
    ''' </summary>
    Public sAdresaUpravit As String = "/Aktuality-foto-upravit.html"
    Public sAdresaOdstranit As String = "/Aktuality-foto-odstranit.html"
    ''' <summary>
    ''' Main table; its language-dependent columns are named with the Properties._Language suffix
    ''' appended.
    ''' </summary>
    Public sTable As String = "[aktuality].[list]"
    ''' <summary>
    ''' Gallery table; each of its rows points to a record through zaznamid.
    ''' </summary>
    Public sTableFoto As String = "[aktuality].[fotogalerie]"
    Public bShowLocalization As Boolean = True
    ''' <summary>
    ''' The main photo and file upload handlers extend these two paths in place for each file. The
    ''' delete handlers build their folder paths from the unextended value that a fresh request
    ''' starts with.
    ''' </summary>
    Private sFotoCestaRelativni As String = Properties._PathFotoRelative & "/Aktuality"
    Private sFotoCestaAbsolutni As String = Properties._PathFoto & "\Aktuality"
    ''' <summary>
    ''' When False, the main photo and file handlers skip the version step. The path is then not
    ''' extended, so the upload is saved straight in the base Aktuality folder.
    ''' </summary>
    Public bPovolitVerzeFotografii As Boolean = True

#End Region
#Region "Load"

    ''' <summary>
    ''' Provede kontrolu
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Runs in the browser before the postback that triggers cmdSave_Click.
        cmdSave.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání záznamu...');")
        cTitle._Nadpis("Aktuality")

        '----------------------------------------------------
        'Připravím upload
        '----------------------------------------------------
        Dim o = New ZenvoTix.Localize
        o.RadAsyncUpload(cmdFoto)
        ' Client function run once the files have uploaded. The FileUploaded handlers below run on
        ' the postback that follows.
        cmdFoto.OnClientFilesUploaded = "fUploaded"
        cmdFoto.AllowedFileExtensions = {".jpg", ".png"}
        cmdFoto.Localization.Select = "Přidat fotografii"
        cmdFoto.Width = 50

        o.RadAsyncUpload(cmdFoto1)
        cmdFoto1.OnClientFilesUploaded = "fUploaded"
        cmdFoto1.AllowedFileExtensions = {".jpg", ".png"}
        cmdFoto1.Width = 50

        o.RadAsyncUpload(cmdSoubor)
        cmdSoubor.OnClientFilesUploaded = "fUploaded"
        ' Only documents and pictures: the file is saved under its own extension in the web's folder.
        cmdSoubor.AllowedFileExtensions = {".pdf", ".doc", ".docx", ".xls", ".xlsx", ".ppt", ".pptx", ".odt", ".ods", ".rtf", ".txt", ".zip", ".jpg", ".png"}
        cmdSoubor.Width = 50

        ' Each id goes through TryParse. A value that is not a whole number, such as "abc" or
        ' "4.5", becomes empty and is handled as a new record.
        sID = Request.QueryString("id")
        Dim lID As Long
        If sID <> "" AndAlso Not Long.TryParse(sID, lID) Then sID = ""

        '----------------------------------------------------
        'Připravím BC, podnadpis a další věci
        '----------------------------------------------------
        lblBC.Text = "<a href=""/Aktuality-seznam.html"">Aktuality</a>"
        ' This check runs before "0" is cleared below. So id=0 leaves these controls visible, yet
        ' is otherwise treated as a new record.
        If sID = "" Then
            '----------------------------------------------------
            'Jde o nový záznam
            '----------------------------------------------------
            lblFoto1.Visible = False
            cmdFoto1Delete.Visible = False
            lblSoubor.Visible = False
            cmdSouborDelete.Visible = False
            chkZobrazit.Checked = True
        End If

        ' "0" passes TryParse above, so it is mapped to a new record here.
        If sID = "0" Then sID = ""
        If sID <> "" Then
            '----------------------------------------------------
            'Jde o editaci
            '----------------------------------------------------
            sID = Request.QueryString("id")
            lblCaption.Text = "Aktuality"
            cTitle._Podnadpis("upravit")
        Else
            '----------------------------------------------------
            'Jde o nový záznam
            '----------------------------------------------------
            lblCaption.Text = "Aktuality"
            cTitle._Podnadpis("nová aktualita")
            ' Only new records get this breadcrumb suffix. Existing records get their title
            ' appended in NacistData.
            lblBC.Text &= "➞ Nová aktualita"
        End If

        '----------------------------------------------------
        'Načtu data
        '----------------------------------------------------
        If Not IsPostBack Then
            ' Must run before NacistData, which selects a value in this list.
            Call UmisteniFotografie()
            Call NacistData()
        End If

        '----------------------------------------------------
        'Načtu fotogalerii
        '----------------------------------------------------
        Call NacistFotogalerii()

        '----------------------------------------------------
        'přidám třídu pro řazení
        '----------------------------------------------------
        Dim oSort As New ZenvoTix.SortItems
        ' Gets the gallery table, whose items NacistFotogalerii renders as li elements with ids of
        ' the form "sort<id>" inside ul id="sort".
        oSort.InsertSorting(sTableFoto, ZenvoTix.SortItems.eRazeni.Seznam)

        txtNadpis.Focus()

    End Sub

    ''' <summary>
    ''' Načte hodnoty do select boxu
    ''' </summary>
    Sub UmisteniFotografie()
        ' Fills ddFoto_umisteni, whose SelectedItem.Value UlozitZaznam writes into foto_umisteni
        ' without quotes.
        Dim obj As New ZenvoTix.Foto_umisteni
        obj.NaplnitRozbalovaciSeznam(ddFoto_umisteni)
    End Sub

    ''' <summary>
    ''' Načte data
    ''' </summary>
    Sub NacistData()

        '----------------------------------------------------
        'Editace záznamu
        '----------------------------------------------------
        If sID = "" Then
            ' A new record has no stored values. The labels that show the Czech originals are
            ' hidden with a script sent in the response.
            ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
            Exit Sub
        End If

        ' sID is numeric here, because Page_Load cleared anything TryParse rejected.
        Dim dt As DataTable = DB.ExecuteSelectCommand("SELECT * FROM " & sTable & " WHERE id = '" & sID & "'", "")
        ' With no matching row, the form keeps its empty values and the breadcrumb gets no suffix.
        If dt.Rows.Count = 0 Then Exit Sub
        With dt.Rows(0)

            ' The column name depends on the language; for example, the suffix "en" reads
            ' nadpisen. CStr throws on a NULL value, so these columns must hold text.
            txtNadpis.Text = CStr(.Item("nadpis" & Properties._Language))
            txtPopis.Text = CStr(.Item("text" & Properties._Language))
            txtSouborPopis.Text = CStr(.Item("souborpopis" & Properties._Language))
            ddFoto_umisteni.SelectedValue = CStr(.Item("foto_umisteni"))
            Try
                ' datum holds DateTime ticks as written by UlozitZaznam. A value that CLng or Date
                ' rejects, such as NULL, leaves the picker empty instead.
                ddDatum.SelectedDate = New Date(CLng(.Item("datum")))
            Catch ex As Exception
                ddDatum.SelectedDate = Nothing
            End Try
            chkZobrazit.Checked = CBool(.Item("zobrazit" & Properties._Language))

            '----------------------------------------------------
            'Podstrčím do podnadpisu název druhu dokumentu
            '----------------------------------------------------
            If txtNadpis.Text <> "" Then
                lblBC.Text &= "➞ " & txtNadpis.Text
            Else
                lblBC.Text &= "➞ " & .Item("nadpiscz")
            End If

            ' For other languages, the Czech texts are shown next to the inputs for reference. For
            ' Czech, those labels are hidden.
            If Properties._Language <> "cz" Then
                lblNadpis.Text = CStr(.Item("nadpiscz"))
                lblText.Text = CStr(.Item("textcz"))
                lblSouborpopis.Text = CStr(.Item("souborpopiscz"))
            Else
                ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
            End If

            ' The path is built from the version, name and extension columns. For example, id 42,
            ' version 3, name "leto" and ".jpg" check Aktuality\42\01\v3\Nahled1\leto.jpg. The
            ' existence test uses Nahled1, but the image shown is Nahled2.
            If File.Exists(sFotoCestaAbsolutni & "\" & sID & "\01\v" & .Item("foto1verze") & "\Nahled1\" & .Item("foto1nazev") & .Item("foto1pripona")) Then
                lblFoto1.Text = "<img src=""" & sFotoCestaRelativni & "/" & sID & "/01/v" & .Item("foto1verze") & "/Nahled2/" & .Item("foto1nazev") & .Item("foto1pripona") & """ alt=""" & .Item("foto1nazev") & """ />"
                ' With a photo present, the upload control is hidden, so the photo must be deleted
                ' before another one can be uploaded.
                cmdFoto1.Visible = False
                lblFoto1.Visible = True
                cmdFoto1Delete.Visible = True
            Else
                lblFoto1.Visible = False
                cmdFoto1Delete.Visible = False
            End If

            ' Unlike the photo, the file is stored under its own name directly in the version
            ' folder, for example Aktuality\42\Soubor\v2\report.pdf.
            If File.Exists(sFotoCestaAbsolutni & "\" & sID & "\Soubor\v" & .Item("souborverze") & "\" & .Item("soubornazev") & .Item("souborpripona")) Then
                lblSoubor.Text = .Item("soubornazev") & .Item("souborpripona")
                cmdSoubor.Visible = False
                lblSoubor.Visible = True
                cmdSouborDelete.Visible = True
            Else
                lblSoubor.Visible = False
                cmdSouborDelete.Visible = False
            End If

            '----------------------------------------------------
            'Načtu odkaz
            '----------------------------------------------------
            Links.LoadLink(CInt(sStrankaID), CInt(sID), txtTitle.Text, txtLink.Text, "", "", "")

        End With

    End Sub

    ''' <summary>
    ''' Načte fotogalerii
    ''' </summary>
    Sub NacistFotogalerii()
        '----------------------------------------------------
        'Načtu fotogalerii
        '----------------------------------------------------
        Dim text As String = ""
        ' Photos belonging to this record, ordered by their sort column.
        Dim dt As DataTable = DB.ExecuteSelectCommand("SELECT * FROM " & sTableFoto & " WHERE zaznamid = '" & sID & "' ORDER BY sort", "")
        ' The ul wrapper is written only when there are rows, and is closed under the same test
        ' after the loop.
        If dt.Rows.Count > 0 Then text &= "<ul id=""sort"">"
        For Each dr As DataRow In dt.Rows
            ' The li id joins "sort" and the photo's row id, for example "sort7".
            text &= "<li id=""sort" & dr.Item("id") & """>"

            'náhled
            text &= "<div class=""image"">"
            ' The thumbnail comes from Nahled3. If that file is missing, the div stays empty but
            ' the buttons are still rendered.
            If File.Exists(sFotoCestaAbsolutni & "\" & sID & "\" & dr.Item("id") & "\v" & dr.Item("fotoverze") & "\Nahled3\" & dr.Item("fotonazev") & dr.Item("fotopripona")) Then text &= "<img src=""" & sFotoCestaRelativni & "/" & sID & "/" & dr.Item("id") & "/v" & dr.Item("fotoverze") & "/Nahled3/" & dr.Item("fotonazev") & dr.Item("fotopripona") & """ alt=""" & dr.Item("fotonazev") & """ class=""thumb"" />"
            text &= "</div>"

            'tlačítko editovat
            text &= "<div class=""cmdEditovat width-50"" onclick=""location.href='/zaznamid-" & sID & "-" & dr.Item("id") & sAdresaUpravit & "';"">"
            text &= "Upravit"
            text &= "</div>"

            'tlačítko odstranit
            text &= "<div class=""cmdOdstranit width-50"" onclick=""ConfirmDelete('Odstranit fotografii', 'Opravdu chcete odstranit fotografii " & dr.Item("fotonazev") & dr.Item("fotopripona") & "?','/zaznamid-" & sID & "-" & dr.Item("id") & sAdresaOdstranit & "','','');return false;"""">"
            text &= "Odstranit"
            text &= "</div>"

            text &= "</li>"
        Next
        If dt.Rows.Count > 0 Then text &= "</ul>"
        ' All the gallery markup is added as one literal.
        phItems.Controls.Add(New LiteralControl(text))
        text = ""
        ' With no photos, the list placeholder is hidden and a message is shown in its place.
        If dt.Rows.Count = 0 Then
            phItems.Visible = False
            phNoItem.Controls.Add(New LiteralControl("<div class=""noitem"">Není nalezená žádná fotografie.</div>"))
        End If

    End Sub

    ''' <summary>
    ''' Načte nahraný soubor
    ''' </summary>
    Private Sub cmdFoto_FileUploaded(ByVal sender As Object, ByVal e As FileUploadedEventArgs) Handles cmdFoto.FileUploaded

        '----------------------------------------------------
        'Po uploadu dokumentu uložím aktuální záznam
        '----------------------------------------------------
        Call UlozitZaznam()

        ' UlozitZaznam has just run, so sID now holds a real id even for a new record. Every
        ' gallery row inserted below references that id.
        For i As Int16 = 0 To cmdFoto.UploadedFiles.Count - 1

            '----------------------------------------------------
            'Připravím upload
            '----------------------------------------------------
            Dim obj As New ZenvoTix.Document
            ' The name and extension come from the client's file name. The name is passed through
            ' obj.OdstranitDiakritiku before it is used in file names and the database.
            Dim sNazev As String = obj.OdstranitDiakritiku(Path.GetFileNameWithoutExtension(cmdFoto.UploadedFiles(i).FileName), "-")
            Dim sPripona As String = Path.GetExtension(cmdFoto.UploadedFiles(i).FileName)
            Dim iID As Integer = 0
            Dim iSort As Integer = 0

            '----------------------------------------------------
            'Načtu foto a poznám sort, musí být zde - před kontrolou ID
            'Upload se provádí jen při editaci obsahu
            '----------------------------------------------------
            Dim dtSort As DataTable = DB.ExecuteSelectCommand("SELECT max(sort) FROM " & sTableFoto, "")
            Try
                iSort = dtSort.Rows(0).Item(0) + 1
            Catch ex As Exception
                iSort = 1
            End Try
            ' The row is inserted first, so its id can be used to name the photo's folder.
            DB.ExecuteCommand("INSERT INTO " & sTableFoto & " (zaznamid, sort) VALUES (" & sID & ", " & iSort & ")", "")
            dtSort = DB.ExecuteSelectCommand("SELECT max(id) FROM " & sTableFoto, "")
            ' The highest id is taken to be the row just inserted.
            iID = CInt(dtSort.Rows(0).Item(0))

            '----------------------------------------------------
            'Vytvořím cestu pro fotky
            '----------------------------------------------------
            Dim sCesta As String = Properties._PathFoto & "\Aktuality\" & sID & "\" & iID
            ' Bumps the version of the new row: 0 becomes 1, anything else is incremented. A new
            ' row at 0 thus yields a path such as Aktuality\42\7\v1.
            Dim dtVerze As DataTable = DB.ExecuteSelectCommand("SELECT fotoverze FROM " & sTableFoto & " WHERE id = '" & iID & "'", "")
            If dtVerze.Rows.Count > 0 Then
                With dtVerze.Rows(0)
                    If .Item("fotoverze") = 0 Then
                        .Item("fotoverze") = 1
                    Else
                        .Item("fotoverze") += 1
                    End If
                    sCesta &= "\v" & .Item("fotoverze")
                    DB.ExecuteCommand("UPDATE " & sTableFoto & " SET fotoverze = " & .Item("fotoverze") & " WHERE id = '" & iID & "'", "")
                End With
            End If
            ' Creates every missing folder on the path and does nothing if it already exists.
            Directory.CreateDirectory(sCesta)

            '----------------------------------------------------
            'Uložím fotku
            '----------------------------------------------------
            Call cmdFoto.UploadedFiles(i).SaveAs(sCesta & "\original" & sPripona)

            ' Three derived images are written from the saved original into Nahled1, Nahled2 and
            ' Nahled3. NacistFotogalerii checks for and shows only the Nahled3 copy.
            Dim ui As New ZenvoTix.Images.Images
            Call ui.SaveFoto(sCesta, sCesta & "\Nahled1", "original" & sPripona, sNazev, 1280, 0, 80, sPripona)
            Call ui.SaveFoto(sCesta, sCesta & "\Nahled2", "original" & sPripona, sNazev, 600, 0, 80, sPripona)
            Call ui.SaveFoto(sCesta, sCesta & "\Nahled3", "original" & sPripona, sNazev, 0, 150, 80, sPripona)

            ' The name and extension are stored last, with single quotes doubled for the SQL
            ' literal, so the listing can find the Nahled3 file.
            DB.ExecuteCommand("UPDATE " & sTableFoto & " SET fotonazev = '" & Replace(sNazev, "'", "''") & "', fotopripona = '" & Replace(sPripona, "'", "''") & "' WHERE id = '" & iID & "'", "")

        Next

        '----------------------------------------------------
        'Vyvolám znovunačtení stránky
        '----------------------------------------------------
        Response.Redirect("/id-" & sID & sAdresaZaznam)

    End Sub

#End Region
#Region "Foto"

    ''' <summary>
    ''' Načte nahraný soubor
    ''' </summary>
    Private Sub cmdFoto1_FileUploaded(ByVal sender As Object, ByVal e As FileUploadedEventArgs) Handles cmdFoto1.FileUploaded

        '----------------------------------------------------
        'Po uploadu dokumentu uložím aktuální záznam
        '----------------------------------------------------
        Call UlozitZaznam()

        ' Each file starts from the same folder, so its version folder is not appended to the last one's.
        Dim sZakladAbsolutni As String = sFotoCestaAbsolutni, sZakladRelativni As String = sFotoCestaRelativni
        ' Every file overwrites the same foto1 columns, so with several files the last one is what
        ' the record keeps.
        For i As Int16 = 0 To cmdFoto1.UploadedFiles.Count - 1
            sFotoCestaAbsolutni = sZakladAbsolutni
            sFotoCestaRelativni = sZakladRelativni

            '----------------------------------------------------
            'Připravím upload
            '----------------------------------------------------
            Dim obj As New ZenvoTix.Document
            Dim sNazev As String = obj.OdstranitDiakritiku(Path.GetFileNameWithoutExtension(cmdFoto1.UploadedFiles(i).FileName), "-")
            Dim sPripona As String = Path.GetExtension(cmdFoto1.UploadedFiles(i).FileName)

            ' Version step: reading the current number and storing number + 1 means each upload
            ' lands in a new folder.
            If bPovolitVerzeFotografii = True Then
                '----------------------------------------------------
                'Musím zjistit protože vkládám novou verzi a proto číslo verze zvednu o 1
                '----------------------------------------------------
                Dim dtVerze As DataTable = DB.ExecuteSelectCommand("SELECT foto1verze FROM " & sTable & " WHERE id = '" & sID & "'", "")
                If dtVerze.Rows.Count > 0 Then
                    With dtVerze.Rows(0)
                        ' For example, version 2 becomes 3 and the folder Aktuality\42\01\v3.
                        ' Older version folders are left on disk; cmdFoto1Delete removes the whole
                        ' 01 folder.
                        If .Item("foto1verze") = 0 Then
                            .Item("foto1verze") = 1
                        Else
                            .Item("foto1verze") += 1
                        End If
                        sFotoCestaAbsolutni &= "\" & sID & "\01\v" & .Item("foto1verze")
                        sFotoCestaRelativni &= "/" & sID & "/01/v" & .Item("foto1verze")
                        DB.ExecuteCommand("UPDATE " & sTable & " SET foto1verze = " & .Item("foto1verze") & " WHERE id = '" & sID & "'", "")
                    End With
                End If
            End If


            '----------------------------------------------------
            'Uložím fotku
            '----------------------------------------------------
            Directory.CreateDirectory(sFotoCestaAbsolutni)
            ' The upload is stored as "original" plus its extension. The three SaveFoto calls read
            ' it from there.
            Call cmdFoto1.UploadedFiles(i).SaveAs(sFotoCestaAbsolutni & "\" & "original" & sPripona)

            Dim ui As New ZenvoTix.Images.Images
            ' NacistData tests for the Nahled1 copy and displays the Nahled2 copy.
            Call ui.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled1", "original" & sPripona, sNazev, 1300, 0, 80, sPripona)
            Call ui.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled2", "original" & sPripona, sNazev, 250, 0, 80, sPripona)
            Call ui.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled3", "original" & sPripona, sNazev, 600, 0, 80, sPripona)

            ' Only the name and extension are written here. The version was already stored above.
            DB.ExecuteCommand("UPDATE " & sTable & " SET foto1nazev = '" & Replace(sNazev, "'", "''") & "', foto1pripona = '" & Replace(sPripona, "'", "''") & "' WHERE id = '" & sID & "'", "")

        Next

        '----------------------------------------------------
        'Vyvolám znovunačtení stránky
        '----------------------------------------------------
        Response.Redirect("/id-" & sID & sAdresaSave)

    End Sub

    ''' <summary>
    ''' Odstraní obrázek
    ''' </summary>
    ''' <param name="sender">objekt volající funkci</param>
    ''' <param name="e">proměnné</param>
    Private Sub cmdFoto1Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFoto1Delete.Click
        '----------------------------------------------------
        'Po uploadu dokumentu také uložím aktuální článek
        '----------------------------------------------------
        Call UlozitZaznam()

        '----------------------------------------------------
        'Odstraním soubory
        '----------------------------------------------------
        Try
            Dim obj As New ZenvoTix.DirectoryDelete
            ' Removes every version folder of the main photo. Any exception is swallowed, so the
            ' columns below are cleared even if the folder could not be deleted.
            Call obj.Delete(sFotoCestaAbsolutni & "\" & sID & "\01")
        Catch ex As Exception
        End Try
        ' foto1verze is not reset, so the next upload continues the numbering, for example v4
        ' after v3.
        DB.ExecuteCommand("UPDATE " & sTable & " SET foto1nazev = '', foto1pripona = '' WHERE id = '" & sID & "'", "")
        Response.Redirect("/id-" & sID & sAdresaSave)
    End Sub

#End Region
#Region "Soubor"

    ''' <summary>
    ''' Načte nahraný soubor
    ''' </summary>
    Private Sub cmdSoubor_FileUploaded(ByVal sender As Object, ByVal e As FileUploadedEventArgs) Handles cmdSoubor.FileUploaded

        '----------------------------------------------------
        'Po uploadu dokumentu také uložím aktuální záznam
        '----------------------------------------------------
        Call UlozitZaznam()

        ' Each file starts from the same folder, so its version folder is not appended to the last one's.
        Dim sZakladAbsolutni As String = sFotoCestaAbsolutni, sZakladRelativni As String = sFotoCestaRelativni
        ' As with the main photo, every file overwrites the same columns, and the last file
        ' uploaded is the one kept.
        For i As Int16 = 0 To cmdSoubor.UploadedFiles.Count - 1
            sFotoCestaAbsolutni = sZakladAbsolutni
            sFotoCestaRelativni = sZakladRelativni

            '----------------------------------------------------
            'Připravím upload
            '----------------------------------------------------
            Dim obj As New ZenvoTix.Document
            Dim sNazev As String = obj.OdstranitDiakritiku(Path.GetFileNameWithoutExtension(cmdSoubor.UploadedFiles(i).FileName), "-")
            Dim sPripona As String = Path.GetExtension(cmdSoubor.UploadedFiles(i).FileName)

            If bPovolitVerzeFotografii = True Then
                '----------------------------------------------------
                'Musím zjistit protože vkládám novou verzi a proto číslo verze zvednu o 1
                '----------------------------------------------------
                Dim dtVerze As DataTable = DB.ExecuteSelectCommand("SELECT souborverze FROM " & sTable & " WHERE id = '" & sID & "'", "")
                ' Same version bump as the main photo: 0 becomes 1, otherwise number + 1, in the
                ' folder Soubor\vN.
                If dtVerze.Rows.Count > 0 Then
                    With dtVerze.Rows(0)
                        If .Item("souborverze") = 0 Then
                            .Item("souborverze") = 1
                        Else
                            .Item("souborverze") += 1
                        End If
                        sFotoCestaAbsolutni &= "\" & sID & "\Soubor\v" & .Item("souborverze")
                        sFotoCestaRelativni &= "/" & sID & "/Soubor/v" & .Item("souborverze")
                        DB.ExecuteCommand("UPDATE " & sTable & " SET souborverze = " & .Item("souborverze") & " WHERE id = '" & sID & "'", "")
                    End With
                End If
            End If

            '----------------------------------------------------
            'Uložím soubor
            '----------------------------------------------------
            Directory.CreateDirectory(sFotoCestaAbsolutni)
            ' Saved under the cleaned name rather than "original", which matches the path
            ' NacistData checks.
            Call cmdSoubor.UploadedFiles(i).SaveAs(sFotoCestaAbsolutni & "\" & sNazev & sPripona)
            ' souborvelikost receives the upload's ContentLength in bytes.
            DB.ExecuteCommand("UPDATE " & sTable & " SET soubornazev = '" & Replace(sNazev, "'", "''") & "', souborpripona = '" & Replace(sPripona, "'", "''") & "', souborvelikost = " & cmdSoubor.UploadedFiles(i).ContentLength & " WHERE id = '" & sID & "'", "")

        Next

        '----------------------------------------------------
        'Vyvolám znovunačtení stránky
        '----------------------------------------------------
        Response.Redirect("/id-" & sID & sAdresaSave)

    End Sub

    ''' <summary>
    ''' Odstraní soubor
    ''' </summary>
    ''' <param name="sender">objekt volající funkci</param>
    ''' <param name="e">proměnné</param>
    Private Sub cmdSouborDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSouborDelete.Click
        '----------------------------------------------------
        'Po uploadu dokumentu také uložím aktuální článek
        '----------------------------------------------------
        Call UlozitZaznam()

        '----------------------------------------------------
        'Odstraním soubory
        '----------------------------------------------------
        Try
            Dim obj As New ZenvoTix.DirectoryDelete
            ' Removes every version of the attached file. Errors are swallowed as in
            ' cmdFoto1Delete_Click.
            Call obj.Delete(sFotoCestaAbsolutni & "\" & sID & "\Soubor")
        Catch ex As Exception
        End Try
        ' Only the name and extension are cleared. souborverze and souborvelikost keep their
        ' values.
        DB.ExecuteCommand("UPDATE " & sTable & " SET soubornazev = '', souborpripona = '' WHERE id = '" & sID & "'", "")
        Response.Redirect("/id-" & sID & sAdresaSave)
    End Sub

#End Region
#Region "Save"

    ''' <summary>
    ''' Uloží záznam
    ''' </summary>
    Sub UlozitZaznam()

        '----------------------------------------------------
        'Založím nový záznam
        '----------------------------------------------------
        If sID = "" Then
            ' A new record gets a sort one lower than the current minimum; for example, a minimum
            ' of 5 gives 4. On an empty table the minimum is NULL, the subtraction throws, and the
            ' sort stays 1.
            Dim iSort As Int16 = 1
            Dim dt As DataTable = DB.ExecuteSelectCommand("SELECT min(sort) FROM " & sTable, "")
            Try
                iSort = dt.Rows(0).Item(0) - 1
            Catch ex As Exception
            End Try

            DB.ExecuteCommand("INSERT INTO " & sTable & " (sort) VALUES (" & iSort & ")", "")
            dt = DB.ExecuteSelectCommand("SELECT max(id) FROM " & sTable, "")
            ' From here on, the rest of this method and the caller use the new id. This is how the
            ' upload and delete handlers work on a record that did not exist before.
            sID = dt.Rows(0).Item(0)
        End If

        '----------------------------------------------------
        'Získám datum jako číslo (pro ORDER BY)
        '----------------------------------------------------
        Dim dat As Long
        Try
            ' Ticks count 100-nanosecond intervals from the start of year 1, so a later date
            ' always gives a larger number and ordering by datum is chronological.
            dat = ddDatum.SelectedDate.Value.Ticks
        Catch
            ' With no date chosen, SelectedDate.Value throws, and datum is stored as 0. The UPDATE
            ' that follows writes only the current language's text columns plus the shared datum
            ' and foto_umisteni. zobrazit receives the Boolean as the text "True" or "False".
            dat = 0
        End Try

        '----------------------------------------------------
        'Odeberu všechny speciální znaky
        '----------------------------------------------------
        DB.ExecuteCommand("UPDATE " & sTable & " SET " _
                                        & "nadpis" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtNadpis.Text) & "', " _
                                        & "text" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtPopis.Text) & "', " _
                                        & "souborpopis" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtSouborPopis.Text) & "', " _
                                        & "datum = " & dat & ", " _
                                        & "foto_umisteni = " & ddFoto_umisteni.SelectedItem.Value & ", " _
                                        & "zobrazit" & Properties._Language & " = '" & chkZobrazit.Checked & "' " _
                                  & "WHERE id = " & sID, "")

        '----------------------------------------------------
        'Uložím odkaz
        '----------------------------------------------------
        If txtTitle.Text = "" Then txtTitle.Text = txtNadpis.Text
        ' An empty title or link takes the heading before saving. These filled-in values also stay
        ' in the text boxes for the rest of the request.
        If txtLink.Text = "" Then txtLink.Text = txtNadpis.Text
        ' Both ids go through CInt. sID is numeric at this point, whether it came from the query
        ' string or from the insert above.
        Links.SaveLink(CInt(sStrankaID), CInt(sID), txtTitle.Text, txtLink.Text, "", "", "")

    End Sub

    ''' <summary>
    ''' Otevře úvodní stránku
    ''' </summary>
    ''' <param name="sender">objekt volající funkci</param>
    ''' <param name="e">proměnné</param>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' Saves the form, creating the row if it is new, and then goes back to the list.
        Call UlozitZaznam()
        Response.Redirect(sAdresaStorno)
    End Sub

    ''' <summary>
    ''' Otevře úvodní stránku
    ''' </summary>
    ''' <param name="sender">objekt volající funkci</param>
    ''' <param name="e">proměnné</param>
    Private Sub cmdStorno_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdStorno.Click
        ' Leaves without saving the form. Uploads and deletions already made have saved the form
        ' through UlozitZaznam, so cancelling does not undo them.
        Response.Redirect(sAdresaStorno)
    End Sub

#End Region

End Class
