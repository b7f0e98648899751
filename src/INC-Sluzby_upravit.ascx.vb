Imports System.Web.UI.WebControls

Public Class Sluzby_Upravit
	Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Receives the page heading through _Nadpis and the subheading through _Podnadpis while
    ''' Page_Load runs.
    ''' </summary>
    Public cTitle As Title
    Public sStrankaID As String = "300" 'pozadavekID, cislo stranky dle vyctu
    ''' <summary>
    ''' An empty value means a new record. Page_Load clears it for "0" or any non-integer query
    ''' value, and UlozitZaznam fills it with the newest id after the first insert.
    ''' </summary>
    Public sID As String 'aktualni ID zaznamu
    ''' <summary>
    ''' Placed after "/id-" &amp; sID so that an upload or delete reloads this editor on the same
    ''' record, e.g. "/id-12/Sluzby-upravit.html".
    ''' </summary>
    Public sAdresaSave As String = "/Sluzby-upravit.html" 'adresa pro refresh stranky
    Public sAdresaStorno As String = "/Sluzby-seznam.html" 'adresa pro navraat po storno nebo ulozeni
    Public sTable As String = "[sluzby].[list]" 'nazev tabulky
    Public bShowLocalization As Boolean = True
    ''' <summary>
    ''' Base photo folders. cmdFoto1_FileUploaded appends sID, Pozadi and a version folder to them
    ''' during an upload; NacistData and the delete handler build the same layout from these bases.
    ''' </summary>
    Private sFotoCestaRelativni As String = properties._PathFotoRelative & "/Sluzby"
    Private sFotoCestaAbsolutni As String = properties._PathFoto & "\Sluzby"
    ''' <summary>
    ''' When True, each upload raises foto1verze and stores its files under a new v&lt;version&gt;
    ''' folder. When False, files go straight into the base folder.
    ''' </summary>
    Public bPovolitVerzeFotografii As Boolean = True

    ''' <summary>
    ''' Runs on every request: it sets up the uploader, turns the query id into sID and sets the
    ''' captions. The record is loaded only on the first request, so posted-back edits are not
    ''' overwritten.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        cmdSave.Attributes.Add("onclick", "ShowPopInfo('Probíhá ukládání záznamu...');") 'poppup krev aktualizaci

        Dim loc As New ZenvoTix.Localize
        loc.RadAsyncUpload(cmdFoto1)
        cmdFoto1.OnClientFilesUploaded = "fUploaded"
        cmdFoto1.AllowedFileExtensions = {".jpg", ".png"}
        cmdFoto1.Width = Unit.Pixel(50)

        cTitle._Nadpis("Služby")

        sID = Request.QueryString("id")

        lblBC.Text = "<a href=""/Sluzby-seznam.html"">Služby</a>"

        'lzeta na to nekdy je lepsi mit zadnou spec podminku jako lepsi cytelnost kodu - efektivita
        If sID = "" Then
            lblFoto1.Visible = False
            cmdFoto1Delete.Visible = False
            chkZobrazit.Checked = True
        End If
        'ošetření nesmyslné hodnoty ID
        If sID = "0" Then sID = ""
        Dim nID As Integer
        If sID <> "" AndAlso Not Integer.TryParse(sID, nID) Then sID = ""

        If sID <> "" Then
            ' Reads the raw query value again; after the checks above it equals the current sID.
            sID = Request.QueryString("id")
            lblCaption.Text = "Služby"
            cTitle._Podnadpis("upravit")
        Else
            lblCaption.Text = "Služby"
            cTitle._Podnadpis("nový článek")
            lblBC.Text += "➞ Nový článek"
        End If


        If Not IsPostBack Then NacistData()

        txtNadpis.Focus()
    End Sub

    ''' <summary>
    ''' For a new record, only hides the localization labels. Otherwise it fills the form from the
    ''' current-language columns, shows the Czech original alongside for other languages, and shows
    ''' the photo when its file exists.
    ''' </summary>
    Public Sub NacistData()
        If sID = "" Then
            ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
            Exit Sub
        End If

        Dim dt As DataTable
        Dim row As DataRow
        dt = DB.ExecuteSelectCommand("SELECT * FROM " & sTable & " WHERE id = '" & sID & "'", "")
        'osetre situaci pokud se nenajde zaznam
        If dt.Rows.Count = 0 Then Exit Sub
        row = dt.Rows(0)

        'data pro vsechny jazykové verze
        txtNadpis.Text = row("nadpis" & properties._Language)
        txtPopis.Text = row("text" & properties._Language)

        chkZobrazit.Checked = row("zobrazit" & properties._Language)

        ' The breadcrumb falls back to the Czech title when the current language has no title yet.
        If txtNadpis.Text <> "" Then
            lblBC.Text += "➞ " & txtNadpis.Text
        Else
            lblBC.Text += "➞ " & row("nadpiscz")
        End If

        'data pouze pro nedefaultní jazouvové verze
        If properties._Language <> "cz" Then
            lblNadpis.Text = row("nadpiscz")
            lblText.Text = row("textcz")
        Else
            ajax.ResponseScripts.Add("$('.label-localize').css('display','none');")
        End If

        ' Existence is checked on Nahled1, but the image shown is the Nahled2 copy of the same
        ' version. When the file exists the uploader is hidden, so only delete is offered.
        If System.IO.File.Exists(sFotoCestaAbsolutni & "\" & sID & "\Pozadi\v" & row("foto1verze") & "\Nahled1\" & row("foto1nazev") & row("foto1pripona")) = True Then
            lblFoto1.Text = "<img src=""" & sFotoCestaRelativni & "/" & sID & "/Pozadi/v" & row("foto1verze") & "/Nahled2/" & row("foto1nazev") & row("foto1pripona") & """ alt=""" & row("foto1nazev") & """ />"
            cmdFoto1.Visible = False
            lblFoto1.Visible = True
            cmdFoto1Delete.Visible = True
        Else
            lblFoto1.Visible = False
            cmdFoto1Delete.Visible = False
        End If

    End Sub


    ''' <summary>
    ''' Saves the form first, so a new record gets an id for folder names. Each uploaded file then
    ''' raises the version, saves its original and three copies, and records its name and extension
    ''' before the editor reloads.
    ''' </summary>
    Private Sub cmdFoto1_FileUploaded(sender As Object, e As Telerik.Web.UI.FileUploadedEventArgs) Handles cmdFoto1.FileUploaded
        UlozitZaznam()

        ' Each file starts from the same folder, so its version folder is not appended to the last one's.
        Dim sZakladAbsolutni As String = sFotoCestaAbsolutni, sZakladRelativni As String = sFotoCestaRelativni
        For i As Int16 = 0 To cmdFoto1.UploadedFiles.Count - 1
            sFotoCestaAbsolutni = sZakladAbsolutni
            sFotoCestaRelativni = sZakladRelativni
            Dim doc As New ZenvoTix.Document
            Dim sFotoNazev As String, sPripona As String
            ' The name without diacritics, with "-" as separator, names the resized copies and is
            ' stored in foto1nazev.
            sFotoNazev = doc.OdstranitDiakritiku(IO.Path.GetFileNameWithoutExtension(cmdFoto1.UploadedFiles(i).FileName), "-")
            sPripona = IO.Path.GetExtension(cmdFoto1.UploadedFiles(i).FileName)

            'ziskani a kontrola verze fotografie
            If bPovolitVerzeFotografii = True Then
                Dim dt As DataTable
                Dim row As DataRow
                dt = DB.ExecuteSelectCommand("SELECT foto1verze FROM " & sTable & " WHERE id = '" & sID & "'", "")
                If dt.Rows.Count > 0 Then
                    row = dt.Rows(0)
                    ' Version 0 becomes 1, otherwise it increments; e.g. 3 becomes 4, giving
                    ' ...\<id>\Pozadi\v4. It is written back at once, so the next file in the loop
                    ' gets 5.
                    If row("foto1verze") = 0 Then
                        row("foto1verze") = 1
                    Else
                        row("foto1verze") += 1
                    End If
                    sFotoCestaAbsolutni += "\" & sID & "\Pozadi\v" & row("foto1verze")
                    sFotoCestaRelativni += "/" & sID & "/Pozadi/v" & row("foto1verze")
                    DB.ExecuteCommand("UPDATE " & sTable & " SET foto1verze = " & row("foto1verze") & " WHERE id = '" & sID & "'", "")
                End If
            End If

            'uložení fotografie
            System.IO.Directory.CreateDirectory(sFotoCestaAbsolutni)
            cmdFoto1.UploadedFiles(i).SaveAs(sFotoCestaAbsolutni & "\original" & sPripona)

            'vytvoření náhledů
            Dim img As New ZenvoTix.Images.Images
            ' The three copies differ only in the 1920, 250 and 600 argument; NacistData checks
            ' Nahled1 and displays Nahled2.
            img.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled1", "original" & sPripona, sFotoNazev, 1920, 0, 80, sPripona)
            img.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled2", "original" & sPripona, sFotoNazev, 250, 0, 80, sPripona)
            img.SaveFoto(sFotoCestaAbsolutni, sFotoCestaAbsolutni & "\Nahled3", "original" & sPripona, sFotoNazev, 600, 0, 80, sPripona)

            ' Only the name and extension are stored; the path is rebuilt from sID and foto1verze
            ' when displayed.
            DB.ExecuteCommand("UPDATE " & sTable & " SET foto1nazev = N'" & sFotoNazev.Replace("'", "''") & "', foto1pripona = N'" & sPripona.Replace("'", "''") & "' WHERE id = '" & sID & "'", "")
        Next

        Response.Redirect("/id-" & sID & sAdresaSave)
    End Sub

    ''' <summary>
    ''' Saves pending edits and removes the whole Pozadi folder with every version. Errors while
    ''' deleting are swallowed, so the name and extension are still cleared.
    ''' </summary>
    Private Sub cmdFoto1Delete_Click(sender As Object, e As EventArgs) Handles cmdFoto1Delete.Click
        UlozitZaznam()
        Try
            Dim d As New ZenvoTix.DirectoryDelete
            d.Delete(sFotoCestaAbsolutni & "\" & sID & "\Pozadi")
        Catch ex As Exception
        End Try

        ' foto1verze is kept, so the next upload continues the numbering.
        DB.ExecuteCommand("UPDATE " & sTable & " SET foto1nazev = '', foto1pripona = '' WHERE id = '" & sID & "'", "")

        Response.Redirect("/id-" & sID & sAdresaSave)
    End Sub

    ''' <summary>
    ''' For a new record, first inserts a row whose sort is one above the current maximum and takes
    ''' the largest id as sID. It then writes the title, text and visibility into the current
    ''' language's columns.
    ''' </summary>
    Sub UlozitZaznam()
        If sID = "" Then 'novy zaznam
            'pocatecni ulozeni dat (create)
            Dim sort As Int16 = 1

            Dim dt1 As DataTable
            dt1 = DB.ExecuteSelectCommand("SELECT max(sort) FROM " & sTable, "")
            ' e.g. a maximum sort of 7 gives 8; if reading the maximum fails, sort stays 1.
            Try
                sort = dt1.Rows(0)(0) + 1
            Catch ex As Exception
            End Try

            DB.ExecuteCommand("INSERT INTO " & sTable & " (sort) VALUES (" & sort & ")", "")

            ' Relies on the row just inserted having the largest id.
            dt1 = DB.ExecuteSelectCommand("SELECT max(id) FROM " & sTable, "")
            sID = dt1.Rows(0)(0)
        End If

        ' Column names get the language code as a suffix, e.g. nadpiscz, textcz and zobrazitcz
        ' when properties._Language is "cz".
        DB.ExecuteCommand("UPDATE " & sTable & " SET nadpis" & properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtNadpis.Text) & "', text" & properties._Language & " = '" & Docs._PrevestTextNaBezpecny(txtPopis.Text) & "', zobrazit" & properties._Language & " = '" & chkZobrazit.Checked & "' WHERE id = " & sID, "")
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        UlozitZaznam()
        Response.Redirect(sAdresaStorno)
    End Sub

    ''' <summary>
    ''' Returns to the list without saving.
    ''' </summary>
    Private Sub cmdStorno_Click(sender As Object, e As EventArgs) Handles cmdStorno.Click
        Response.Redirect(sAdresaStorno)
    End Sub
End Class
