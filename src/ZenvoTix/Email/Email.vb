Imports System
Imports System.Text
Imports System.Linq
Imports System.Data.SqlTypes
Imports System.Net
Imports System.Net.Mail
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI
Imports System.IO
Imports System.Reflection
Imports System.Drawing

Namespace ZenvoTix.Email
''' <summary>
''' Sends HTML mail through System.Net.Mail. Every method wraps the caller's fragment in a full HTML
''' document declared as UTF-8, then sends it over SMTP.
''' </summary>
Module Email

    ''' <summary>
    ''' sZprava goes into the body unescaped, so it must already be HTML. Credentials are set only
    ''' when sUsername is non-empty; otherwise the client sends without authentication. The port
    ''' defaults to 25.
    ''' </summary>
    Public Sub OdeslatEmail(ByVal sOdesilatel As String, ByVal sPrijemce As String, ByVal sPredmet As String, ByVal sZprava As String, Optional ByVal sSMTP As String = "", Optional ByVal sUsername As String = "", Optional ByVal sPassword As String = "", Optional iPort As Int32 = 25)
        Dim msg As New MailMessage(sOdesilatel, sPrijemce, sPredmet, "<html><head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><style>body {font-family: Arial CE, sans-serif;font-size:12px;}</style></head><body>" & sZprava & "</body></html>")
        msg.IsBodyHtml = True
        msg.BodyEncoding = System.Text.Encoding.UTF8

        ' sSMTP is the server host name handed to SmtpClient.
        Dim oSend As New SmtpClient(sSMTP)
        If sUsername <> "" Then
            Dim NC As New NetworkCredential(sUsername, sPassword)
            oSend.Credentials = NC
        End If

        oSend.Port = iPort
        ' Any exception from Send is caught and dropped, so the caller cannot tell whether the
        ' mail left.
        Try
            oSend.Send(msg)
        Catch ex As Exception
        End Try
    End Sub
    
    ''' <summary>
    ''' Works like OdeslatEmail, but the server, account and port are fixed here. Its style block
    ''' also defines the GreenBox and Caption classes, which sZprava can use.
    ''' </summary>
    Public Sub OdeslatEmailAutoSMTP(ByVal sOdesilatel As String, ByVal sPrijemce As String, ByVal sPredmet As String, ByVal sZprava As String)
        Dim msg As New MailMessage(sOdesilatel, sPrijemce, sPredmet, "<html><head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><style>body {font-family: Arial CE, sans-serif;font-size:12px;line-height:23px;} .GreenBox {padding:15px;padding-bottom:10px;padding-top:5px;background-color:#e5f5e3;border:1px solid #aed4a9;} .Caption {font-size:16px;line-height:27px;}</style></head><body>" & sZprava & "</body></html>")
        msg.IsBodyHtml = True
        msg.BodyEncoding = System.Text.Encoding.UTF8

        Dim oSend As New SmtpClient("mail.webhost.example")
        
        Dim NC As New NetworkCredential("user@webhost.example", "YOUR_SMTP_PASSWORD")
        oSend.Credentials = NC
        
        oSend.Port = 25
        Try
            oSend.Send(msg)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Attaches every file uploaded through the RadAsyncUpload control. Each file is first saved
    ''' under Properties._PathFoto\Temp in its own new folder named "A" plus a GUID, so two uploads
    ''' with the same name never overwrite each other.
    ''' </summary>
    Public Sub OdeslatEmailPriloha(ByVal sOdesilatel As String, ByVal sPrijemce As String, ByVal sPredmet As String, ByVal sZprava As String, ByVal filePriloha As RadAsyncUpload)
        Dim msg As New MailMessage(sOdesilatel, sPrijemce, sPredmet, "<html><head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""></head><body><span style=""font-family: Arial CE, sans-serif;font-size:12px;"">" & sZprava & "</span></body></html>")

        msg.IsBodyHtml = True
        msg.BodyEncoding = System.Text.Encoding.UTF8

        Try
            If filePriloha.UploadedFiles.Count = 0 Then
            Else
                For iPriloha As Int16 = 0 To filePriloha.UploadedFiles.Count - 1
                    Dim g As String = "A" + System.Guid.NewGuid.ToString()
                    Directory.CreateDirectory(Properties._PathFoto + "\Temp\" & g)
                    ' Path.GetFileName keeps only the last segment of the name the upload reports.
                    Dim FileName As String = Path.GetFileName(filePriloha.UploadedFiles(iPriloha).FileName)
                    filePriloha.UploadedFiles(iPriloha).SaveAs(Properties._PathFoto + "\Temp\" & g & "\" & FileName)
                    msg.Attachments.Add(New Net.Mail.Attachment(Properties._PathFoto + "\Temp\" & g & "\" & FileName))
                Next
            End If
        Catch ex As Exception
            ' An error while saving or attaching ends the loop. Attachments added before it are
            ' still sent, and the body is left as it was.
            msg.Body &= ""
        End Try
        
        Dim oSend As New SmtpClient("send.webhost.example")

        Dim NC As New NetworkCredential("smtp@webhost.example", "YOUR_SMTP_PASSWORD")
        oSend.Credentials = NC

        oSend.Port = 25
        Try
            oSend.Send(msg)
        Catch ex As Exception
        End Try
        ' Disposing the message releases the attachment streams that hold the saved files.
        msg.Dispose()
    End Sub
    
    
    ''' <summary>
    ''' Overload that takes up to three local file paths; an empty path is skipped.
    ''' </summary>
    Public Sub OdeslatEmailPriloha(ByVal sOdesilatel As String, ByVal sPrijemce As String, ByVal sPredmet As String, ByVal sZprava As String, ByVal sPath As String, ByVal sPath2 As String, ByVal sPath3 As String)
        Dim msg As New MailMessage(sOdesilatel, sPrijemce, sPredmet, "<html><head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""></head><body><span style=""font-family: Arial CE, sans-serif;font-size:12px;"">" & sZprava & "</span></body></html>")
        
        msg.IsBodyHtml = True
        msg.BodyEncoding = System.Text.Encoding.UTF8
        
        If sPath <> "" Then
            ' Attachments are created outside any Try, so a path that cannot be opened raises to
            ' the caller before anything is sent.
            msg.Attachments.Add(New Net.Mail.Attachment(sPath))
        End If
        If sPath2 <> "" Then
            msg.Attachments.Add(New Net.Mail.Attachment(sPath2))
        End If
        If sPath3 <> "" Then
            msg.Attachments.Add(New Net.Mail.Attachment(sPath3))
        End If
        
        Dim oSend As New SmtpClient("send.webhost.example")
        Dim NC As New NetworkCredential("smtp@webhost.example", "YOUR_SMTP_PASSWORD")
        oSend.Credentials = NC

        oSend.Port = 25
        Try
            oSend.Send(msg)
        Catch ex As Exception
        End Try
        msg.Dispose()
    End Sub
    
End Module
End Namespace
