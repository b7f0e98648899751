' Provides an editor control for one reference record (a project), with its texts in the current
' language, a single main photo and an ordered gallery of further photos. Page_Load checks the
' query-string ids, and NacistData then fills the form from the main and photo tables. Every save
' path first calls Ulozit, which creates the record when there is no id yet, so uploads and
' deletions always have an id to use. Photos go into numbered version folders under the record's
' folder, and each handler ends with a redirect that reloads the page or returns to the list.
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic.FileIO

Public Class Projekt_upravit
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Must be assigned before Load, since Page_Load and NacistData call its methods without
    ''' checking for Nothing.
    ''' </summary>
    Public cTitle As Title
    ''' <summary>
    ''' Page identifier passed to Links.LoadLink and Links.SaveLink together with the record id.
    ''' </summary>
    Public sStrankaID As String = "200"
    Public sKategorieID As String = ""
    Public sID As String = ""
    ''' <summary>
    ''' The address suffixes below are appended to prefixes such as "/zaznamid-kat-id" or
    ''' "/strankaid-kat-id-photoid".
    ''' </summary>
    Public sAdresaSave As String = "/Reference-upravit.html" ' název webu
    Public sAdresaSeznam As String = "/Reference-seznam.html" ' název webu
    Public sAdresaUpravit As String = "/Reference-foto-upravit.html" ' název webu
    Public sAdresaOdstranit As String = "/Reference-foto-odstranit.html" ' název webu
    Public sTable As String = "[projekty].[list]" ' tabulka
    Public sTableFoto As String = "[projekty].[fotografie]" ' tabulka fotografií
    Public bShowLocalization As Boolean = True ' Zobrazit lokalizační popis
    ''' <summary>
    ''' The relative base builds image URLs with "/", and the absolute base below builds disk paths
    ''' with "\"; both must describe the same folder tree.
    ''' </summary>
    Private sFotoCestaRelativni As String = Properties._PathFotoRelative & "/Projekty"
    Private sFotoCestaAbsolutni As String = Properties._PathFoto & "\Projekty"
    ''' <summary>
    ''' When on, each upload increments fotoverze and writes into a new "v" folder, so the image URL
    ''' changes and the browser cannot reuse a cached older file.
    ''' </summary>
    Public bPovolitVerzeFotografii As Boolean = True ' povolí funkci verzí fotografií, pro zmrazení prohlížeče ve fotografii

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Both save buttons show the client-side progress popup before posting back.
        cmdSave.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání stránky...');")
        cmdSave2.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání stránky...');")

        ' nastaveni propoedu
        Dim cLocalize As New Admin.ZenvoTix.Localize
        '--------------------------------

        ' Je rychlá verze uploadu
        cLocalize.RadAsyncUpload(cmdFoto)
        '----------------------------------------
        '----------------------------------------
        cmdFoto.Localization.Select = "Přidat fotografii"
        ' Both upload controls call the client function fUploaded when their files finish
        ' uploading, and both accept only .jpg and .png.
        cmdFoto.OnClientFilesUploaded = "fUploaded"
        cmdFoto.AllowedFileExtensions = {".jpg", ".png"}
        cmdFoto.Width = Unit.Pixel(50)

        '--------------------------------
        ' Je rychlá verze uploadu
        cLocalize.RadAsyncUpload(cmdFoto1)
        '----------------------------------------
        '----------------------------------------
        cmdFoto1.OnClientFilesUploaded = "fUploaded"
        cmdFoto1.AllowedFileExtensions = {".jpg", ".png"}
        cmdFoto1.Width = Unit.Pixel(50)
        '----------------------------------------

        sKategorieID = Request.QueryString("kat")
        ' Povolena jsou jen číselná ID
        Dim iCislo As Integer
        ' A non-numeric "kat" becomes an empty string, so the breadcrumb link and later SQL
        ' concatenations receive only digits or nothing.
        If Not Integer.TryParse(sKategorieID, iCislo) Then sKategorieID = ""
        lblBC.Text = "<a href=""/id-" & sKategorieID & "/Reference-seznam.html"">Reference</a>"

        ' Získání ID rubriky a ID záznamu
        sID = Request.QueryString("id")
        ' The same integer check applies to "id", and an id of "0" is then treated as a new
        ' record.
        If Not Integer.TryParse(sID, iCislo) Then sID = ""

        ' Pokud nemáme hodnotu, nechme hodnotu prázdnou
        If sID = "0" Then sID = ""
        ' With no id the form starts as a new, visible record, and the main-photo preview and its
        ' delete button are hidden.
        If sID <> "" Then
            ' Nastavil nadpis podnadpis (lokalizace)
            cTitle._Podnadpis("upravit referenci")
        Else
            ' Nastavil nadpis podnadpis (lokalizace)
            cTitle._Nadpis("Reference")
            cTitle._Podnadpis("nová reference")
            lblBC.Text &= "➞ Nová reference"

            lblFoto1.Visible = False
            cmdFoto1Delete.Visible = False

            ' Nastaví na začátku checkbox, že bude záznam zobrazen
            chkZobrazit.Checked = True
        End If

        ' The placement list is filled only on the first request; on postbacks the control keeps
        ' its items, and NacistData then selects the stored value.
        If IsPostBack = False Then
            UmisteniFotografie()
        End If
        ' Runs on every request, postbacks included, before any click or upload handler.
        NacistData()

        Dim cSort As ZenvoTix.SortItems = New ZenvoTix.SortItems
        ' Called on every load with the photo table and the list mode.
        cSort.InsertSorting(sTableFoto, ZenvoTix.SortItems.eRazeni.Seznam)

        txtNadpis.Focus()

    End Sub

    Sub UmisteniFotografie()
        ' Naplní úložiště pro umístění fotografie
        Dim cFotoUmisteni As New ZenvoTix.Foto_umisteni
        ' Fills the dropdown whose selected value Ulozit later writes unquoted into foto_umisteni.
        cFotoUmisteni.NaplnitRozbalovaciSeznam(ddFoto_umisteni)
        ' -------------------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Loads the record and its photos into the form; with an empty id both queries return no rows,
    ''' so only the empty-gallery state is shown.
    ''' </summary>
    Sub NacistData()

        Dim sFotoItems As String = ""
        ' Hlavní datová tabulka v databázi
        Dim table As DataTable = DB.ExecuteSelectCommand("SELECT * FROM " & sTable & " WHERE id = '" & sID & "'", "")
        Dim dr As DataRow

        ' Nastavení aktivity podle druhu akce
        ' ===========================================================
        If table.Rows.Count > 0 Then
            dr = table.Rows(0)

            ' The heading is read from the column for the current language and falls back to the
            ' Czech column when empty, with "#" shown as a space.
            Dim sNadpis As String = dr("nadpis" & Properties._Language)
            sNadpis = sNadpis.Replace("#", " ")
            If sNadpis = "" Then sNadpis = dr("nadpiscz").ToString.Replace("#", " ")

            lblBC.Text &= "➞ " & sNadpis

            ' Titles longer than 30 characters are cut; for example, a 35-character heading
            ' becomes its first 29 characters plus "...", 32 in all.
            If sNadpis.Length > 30 Then
                sNadpis = sNadpis.Substring(0, 29) & "..."
            End If
            cTitle._Nadpis(sNadpis)

            ' Form fields use the language-suffixed columns, e.g. language "en" reads nadpisen,
            ' textPen-style names like texten and kratkytexten.
            txtNadpis.Text = dr("nadpis" & Properties._Language)
            txtKratkytext.Text = dr("kratkytext" & Properties._Language)
            txtText.Text = dr("text" & Properties._Language)
            ' Under a non-Czech language the Czech texts are shown beside the fields; under Czech
            ' the localisation labels are hidden by a client script.
            chkZobrazit.Checked = dr("zobrazit" & Properties._Language)

            ddFoto_umisteni.SelectedValue = dr("foto_umisteni")

            ' Lokalizační hodnoty
            If Properties._Language <> "cz" Then
                lblNazev.Text = dr("nadpiscz")
                lblText.Text = dr("textcz")
                lblKratkytext.Text = dr("kratkytextcz")
            Else
                ' Zruší kopírování
                ' ============================================
                ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
            End If

            ' The preview is shown only when the Nahled1 file exists in the current version
            ' folder, but the image displayed comes from Nahled2 of that same folder.
            If IO.File.Exists(sFotoCestaAbsolutni & "\" & sKategorieID & "\" & sID & "\Nahled\v" & dr("fotoverze") & "\Nahled1\" & dr("fotonazev") & dr("fotopripona")) = True Then
                lblFoto1.Text = "<img src=""" & sFotoCestaRelativni & "/" & sKategorieID & "/" & sID & "/Nahled/v" & dr("fotoverze") & "/Nahled2/" & dr("fotonazev") & dr("fotopripona") & """ alt=""" & dr("fotonazev") & """ />"
                ' While a main photo exists the upload control is hidden, so it has to be deleted
                ' before another one is uploaded.
                cmdFoto1.Visible = False
                lblFoto1.Visible = True
                cmdFoto1Delete.Visible = True
            Else
                lblFoto1.Visible = False
                cmdFoto1Delete.Visible = False
            End If
        Else
            ' Zruší kopírování
            ' ============================================
            ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")

        End If
        ' ===========================================================
        ' Hlavní datová tabulka v databázi

        table = DB.ExecuteSelectCommand("SELECT * FROM " & sTableFoto & " WHERE projektid = '" & sID & "' ORDER BY sort", "")

        ' The gallery list gets id "sort" and each item "sort" plus the photo id, which is the
        ' markup the sorting script works on; the rows arrive already ordered by the sort column.
        If table.Rows.Count > 0 Then
            sFotoItems &= "<ul id=""sort"">"
        End If

        For Each dr In table.Rows

            sFotoItems &= "<li id=""sort" & dr("id") & """>"
            sFotoItems &= "<div class=""image"">"
            ' Gallery thumbnails are served from Nahled3 inside the photo's own folder,
            ' kat/id/photoid/vN.
            sFotoItems &= "<img src=""" & sFotoCestaRelativni & "/" & sKategorieID & "/" & sID & "/" & dr("id") & "/v" & dr("fotoverze") & "/Nahled3/" & dr("fotonazev") & dr("fotopripona") & """ alt=""" & dr("fotonazev") & """ class=""thumb"" />"
            sFotoItems &= "</div>"
            sFotoItems &= "<div class=""popis"">"
            sFotoItems &= dr("popis" & Properties._Language)
            sFotoItems &= "</div>"
            ' The edit and delete links carry category, record and photo id in the address prefix;
            ' deletion goes through a client confirmation first.
            sFotoItems &= "<div class=""cmdEditovat width-50""><a href=""/strankaid-" & sKategorieID & "-" & sID & "-" & dr("id") & sAdresaUpravit & """>Upravit</a></div>"
            sFotoItems &= "<div class=""cmdOdstranit width-50"" onclick=""ConfirmDelete('Odstranit fotografii', 'Opravdu chcete odstranit fotografii " & dr("fotonazev") & dr("fotopripona") & "?','/strankaid-" & sKategorieID & "-" & sID & "-" & dr("id") & sAdresaOdstranit & "','','');return false;"">"
            sFotoItems &= "Odstranit"
            sFotoItems &= "</div>"

            sFotoItems &= "</li>"

        Next

        If table.Rows.Count > 0 Then
            sFotoItems &= "</ul>"
        End If

        ' The whole gallery is added as a single literal control.
        phItems.Controls.Add(New LiteralControl(sFotoItems))
        sFotoItems = ""

        ' With no photos the gallery placeholder is hidden and a "no photo found" note is shown
        ' instead.
        If table.Rows.Count = 0 Then
            phItems.Visible = False
            phNoItem.Controls.Add(New LiteralControl("<div class=""noitem"">Není nalezená žádná fotografie.</div>"))
        End If

        ' Pokud už mám ID, lze načíst odkazy pro stanoveený jazyk
        If sID <> "" Then
            ' Links for the current language are loaded only for an existing record.
            Links.LoadLink(sStrankaID, sID, txtTitle.Text, txtLink.Text, "", txtDescription.Text, "")
        End If

    End Sub

    ''' <summary>
    ''' Replaces the main photo: it saves the form, writes every uploaded file into a fresh version
    ''' folder, and ends with a redirect to the edit address with the now-known id.
    ''' </summary>
    Private Sub cmdFoto1_FileUploaded(sender As Object, e As Telerik.Web.UI.FileUploadedEventArgs) Handles cmdFoto1.FileUploaded

        ' Ulozit runs first so that a new record gets its id before any path or UPDATE uses sID.
        Ulozit()

        Dim iCount As Int16 = cmdFoto1.UploadedFiles.Count - 1

        ' Each file starts from the same folder, so its version folder is not appended to the last one's.
        Dim sZakladAbsolutni As String = sFotoCestaAbsolutni, sZakladRelativni As String = sFotoCestaRelativni
        ' Each file increments the version again, and the name and extension are overwritten in
        ' the record, so with several files the last one becomes the main photo.
        For j As Int16 = 0 To iCount
            sFotoCestaAbsolutni = sZakladAbsolutni
            sFotoCestaRelativni = sZakladRelativni
            Dim cDocument As New ZenvoTix.Document
            Dim sFotonazev As String = cDocument.OdstranitDiakritiku(Path.GetFileNameWithoutExtension(cmdFoto1.UploadedFiles(j).FileName), "-")

            Dim sFotoPripona As String = Path.GetExtension(cmdFoto1.UploadedFiles(j).FileName)

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            ' Positon
            If bPovolitVerzeFotografii = True Then
                Dim table As DataTable = DB.ExecuteSelectCommand("SELECT fotoverze FROM " & sTable & " WHERE id = '" & sID & "'", "")
                If table.Rows.Count > 0 Then
                    With table.Rows(0)
                        ' Version example: a stored fotoverze of 3 becomes 4, files go to
                        ' ...\kat\id\Nahled\v4, and 4 is written back to the record.
                        If .Item("fotoverze") = 0 Then
                            .Item("fotoverze") = 1
                        Else
                            .Item("fotoverze") += 1
                        End If
                        sFotoCestaAbsolutni &= "\" & sKategorieID & "\" & sID & "\Nahled\v" & .Item("fotoverze")
                        sFotoCestaRelativni &= "/" & sKategorieID & "/" & sID & "/Nahled/v" & .Item("fotoverze")
                        DB.ExecuteCommand("UPDATE " & sTable & " SET fotoverze = " & .Item("fotoverze") & " WHERE id = '" & sID & "'", "")
                    End With
                End If
            End If

            ' CreateDirectory also creates any missing parent folders, and the upload is kept as
            ' "original" plus its extension.
            Directory.CreateDirectory(sFotoCestaAbsolutni)
            cmdFoto1.UploadedFiles(j).SaveAs(sFotoCestaAbsolutni & "\" & "original" & sFotoPripona)

            ' Uložení fotky
            ' ===================================
            Dim cImage As New Admin.ZenvoTix.Images.Images
            ' Three derived images are produced from the original into Nahled1, Nahled2 and
            ' Nahled3, with different size arguments for each; the sanitised file name and the
            ' original extension go into the record afterwards.
            cImage.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled1", "original" & sFotoPripona, sFotonazev, 800, 0, 80, sFotoPripona)
            cImage.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled2", "original" & sFotoPripona, sFotonazev, 250, 0, 80, sFotoPripona)
            cImage.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled3", "original" & sFotoPripona, sFotonazev, 0, 250, 80, sFotoPripona)
            '----------------------------------- 

            DB.ExecuteCommand("UPDATE " & sTable & " SET fotonazev = '" & SqlText(sFotonazev) & "', fotopripona = '" & SqlText(sFotoPripona) & "' WHERE id = '" & sID & "'", "")
        Next

        ' Přesměrování stránky
        Response.Redirect("/zaznamid-" & sKategorieID & "-" & sID & sAdresaSave)

    End Sub

    ''' <summary>
    ''' Removes the main photo by deleting the whole Nahled folder with every version, then clears
    ''' the name and extension and reloads the edit page.
    ''' </summary>
    Private Sub cmdFoto1Delete_Click(sender As Object, e As EventArgs) Handles cmdFoto1Delete.Click

        Ulozit()

        ' A failure during deletion is ignored, so the record is cleared even if the folder is
        ' missing or locked.
        Try
            Dim cDirectory As New ZenvoTix.DirectoryDelete
            cDirectory.Delete(sFotoCestaAbsolutni & "\" & sKategorieID & "\" & sID & "\Nahled")
        Catch ex As Exception

        End Try
        DB.ExecuteCommand("UPDATE " & sTable & " SET fotonazev = '', fotopripona = '' WHERE id = '" & sID & "'", "")
        ' Přesměrování stránky
        Response.Redirect("/zaznamid-" & sKategorieID & "-" & sID & sAdresaSave)

    End Sub

    ''' <summary>
    ''' Adds gallery photos: for each file it inserts a row in the photo table, builds that row's
    ''' folder, saves the image variants and stores the name, then redirects back to the edit page.
    ''' </summary>
    Private Sub cmdFoto_FileUploaded(sender As Object, e As Telerik.Web.UI.FileUploadedEventArgs) Handles cmdFoto.FileUploaded

        Ulozit()

        Dim iCount As Int16 = cmdFoto.UploadedFiles.Count - 1

        For i As Int16 = 0 To iCount
            Dim cDocument As New ZenvoTix.Document
            Dim sFotonazev As String = cDocument.OdstranitDiakritiku(Path.GetFileNameWithoutExtension(cmdFoto.UploadedFiles(i).FileName), "-")

            Dim sFotoPripona As String = Path.GetExtension(cmdFoto.UploadedFiles(i).FileName)

            ' ID záznamu
            Dim iID As Int16 = 0
            ' The new photo is placed after the current last one of this project; with no photos,
            ' max(sort) yields a null, the addition throws, and the catch starts the order at 1.
            Dim iSort As Int16 = 0

            ' Zjištění se má záznam vloží na začátek, nebo na konec
            Dim table2 As DataTable = DB.ExecuteSelectCommand("SELECT max(sort) FROM " & sTableFoto & " WHERE projektid = " & sID, "")

            Try
                iSort = table2.Rows(0).Item(0) + 1
            Catch ex As Exception
                iSort = 1
            End Try
            ' -------------------------------------------------------------------------
            DB.ExecuteCommand("INSERT INTO " & sTableFoto & " (projektid, sort) VALUES (" & sID & ", '" & iSort & "')", "")

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            ' Positon
            table2 = DB.ExecuteSelectCommand("SELECT max(id) FROM " & sTableFoto, "")
            ' The highest id in the photo table is taken as the row just inserted and used for its
            ' folder and later updates.
            iID = table2.Rows(0).Item(0)
            ' -------------------------------------------------------------------------
            Dim sFotoCestaAbsolutniDetail As String = sFotoCestaAbsolutni & "\" & sKategorieID & "\" & sID & "\" & iID
            ' A fresh row is expected to hold version 0, so its first files normally land in
            ' ...\photoid\v1.
            If bPovolitVerzeFotografii = True Then
                table2 = DB.ExecuteSelectCommand("SELECT fotoverze FROM " & sTableFoto & " WHERE id = '" & iID & "'", "")
                If table2.Rows.Count > 0 Then
                    With table2.Rows(0)
                        If .Item("fotoverze") = 0 Then
                            .Item("fotoverze") = 1
                        Else
                            .Item("fotoverze") += 1
                        End If
                        sFotoCestaAbsolutniDetail &= "\v" & .Item("fotoverze")
                        DB.ExecuteCommand("UPDATE " & sTableFoto & " SET fotoverze = " & .Item("fotoverze") & " WHERE id = '" & iID & "'", "")
                    End With
                End If
            End If

            ' Uložení fotky
            ' ===================================
            ' velká
            Directory.CreateDirectory(sFotoCestaAbsolutniDetail)
            ' The original is saved first, then three derived images go into Nahled1, Nahled2 and
            ' Nahled3 with larger size arguments than those for the main photo.
            cmdFoto.UploadedFiles(i).SaveAs(sFotoCestaAbsolutniDetail & "\" & "original" & sFotoPripona)


            Dim cImage As New Admin.ZenvoTix.Images.Images
            cImage.SaveFoto(sFotoCestaAbsolutniDetail, sFotoCestaAbsolutniDetail & "\Nahled1", "original" & sFotoPripona, sFotonazev, 1280, 0, 80, sFotoPripona)
            cImage.SaveFoto(sFotoCestaAbsolutniDetail, sFotoCestaAbsolutniDetail & "\Nahled2", "original" & sFotoPripona, sFotonazev, 600, 0, 80, sFotoPripona)
            cImage.SaveFoto(sFotoCestaAbsolutniDetail, sFotoCestaAbsolutniDetail & "\Nahled3", "original" & sFotoPripona, sFotonazev, 0, 200, 80, sFotoPripona)
            '----------------------------------- 

            DB.ExecuteCommand("UPDATE " & sTableFoto & " SET fotonazev = '" & SqlText(sFotonazev) & "', fotopripona = '" & SqlText(sFotoPripona) & "' WHERE id = '" & iID & "'", "")
        Next

        ' Přesměrování stránky
        Response.Redirect("/zaznamid-" & sKategorieID & "-" & sID & sAdresaSave)

    End Sub

    ''' <summary>
    ''' Writes the form to the main table, inserting a row first when there is no id, and then saves
    ''' the links; columns carry the language suffix, and zobrazit receives the Boolean as the text
    ''' True or False.
    ''' </summary>
    Sub Ulozit()

        ' Vložení záznamu
        ' ===============================================================================
        If sID = "" Then
            ' ID záznamu
            Dim iSort As Int16 = 1
            ' Zjištění se má záznam vloží na začátek, nebo na konec
            Dim table As DataTable = DB.ExecuteSelectCommand("SELECT max(sort) FROM " & sTable, "")

            ' On an empty table max(sort) is null and the exception is swallowed, so the new
            ' record keeps sort 1; otherwise it goes after the highest sort, and rokid takes the
            ' category id.
            Try
                iSort = table.Rows(0).Item(0) + 1
            Catch ex As Exception

            End Try
            ' -------------------------------------------------------------------------
            DB.ExecuteCommand("INSERT INTO " & sTable & " (sort, rokid) VALUES (" & iSort & ", " & sKategorieID & ")", "")

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            ' Získání přidaného ID
            table = DB.ExecuteSelectCommand("SELECT max(id) FROM " & sTable, "")
            ' The highest id becomes sID for this request, so the rest of Ulozit and the calling
            ' handler work with the new record.
            sID = table.Rows(0).Item(0)
            ' -------------------------------------------------------------------------
        End If

        ' Empty title and link fields default to the heading before both are saved.
        If txtTitle.Text = "" Then
            txtTitle.Text = txtNadpis.Text
        End If

        If txtLink.Text = "" Then
            txtLink.Text = txtNadpis.Text
        End If

        ' Uložení do databáze
        DB.ExecuteCommand("UPDATE " & sTable & " SET " & _
        "nadpis" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtNadpis.Text) & "', " & _
        "text" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtText.Text) & "', " & _
        "kratkytext" & Properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtKratkytext.Text) & "', " & _
        "foto_umisteni = " & ddFoto_umisteni.SelectedItem.Value & ", " & _
        "zobrazit" & Properties._Language & " = '" & chkZobrazit.Checked & "' " & _
        "WHERE id = " & sID, "")

        ' Uložení linku
        Links.SaveLink(sStrankaID, sID, txtTitle.Text, txtLink.Text, "", txtDescription.Text, "")

    End Sub

    Private Sub cmdSave_Click(sender As System.Object, e As System.EventArgs) Handles cmdSave.Click, cmdSave2.Click

        ' The confirmation text is set before saving and the redirect goes to the list for the
        ' same category.
        Properties._NotifyText = "Reference je uložená."

        Ulozit()

        ' Přesměrování stránky
        Response.Redirect("/id-" & sKategorieID & sAdresaSeznam)

    End Sub

    ''' <summary>
    ''' Leaves for the list without saving anything.
    ''' </summary>
    Private Sub cmdStorno_Click(sender As System.Object, e As System.EventArgs) Handles cmdStorno.Click, cmdStorno2.Click
        ' Přesměrování stránky
        Response.Redirect("/id-" & sKategorieID & sAdresaSeznam)
    End Sub

    ' Zdvojí apostrofy pro textový literál SQL
    Private Shared Function SqlText(ByVal sHodnota As String) As String
        ' Doubles apostrophes so the value can sit in a quoted SQL literal, e.g. O'Neil becomes
        ' O''Neil; Nothing gives an empty string.
        If sHodnota Is Nothing Then Return ""
        Return sHodnota.Replace("'", "''")
    End Function

End Class
