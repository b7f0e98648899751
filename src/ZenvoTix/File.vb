Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Telerik.Web.UI
Imports System.IO
Imports System.Net
Imports System.Net.Mail
Imports System.Text
Imports System.Drawing.Bitmap
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Namespace ZenvoTix
''' <summary>
''' Inherits Page so that Server.MapPath is available. The other members use HttpContext.Current or
''' WebClient directly.
''' </summary>
Public Class File
    Inherits Page
    ''' <summary>
    ''' Sends a file of the site, given as a virtual path, to the browser as a download named after
    ''' the file.
    ''' </summary>
    Public Sub SaveFileFromInternetToDisk(ByVal sFile As String)
        Try
            Dim sFileName As String = Server.MapPath(sFile)
            If Not System.IO.File.Exists(sFileName) Then
                ' For a missing file, the mapped physical path is written to the response instead.
                HttpContext.Current.Response.Write(sFileName)
                Return
            End If
            Dim _FileInfo As New System.IO.FileInfo(sFileName)
            HttpContext.Current.Response.Clear()
            ' The attachment disposition and octet-stream type make the browser save the file
            ' rather than display it.
            HttpContext.Current.Response.AddHeader("Content-Disposition", "attachment; filename=" & _FileInfo.Name)
            HttpContext.Current.Response.AddHeader("Content-Length", _FileInfo.Length.ToString())
            HttpContext.Current.Response.ContentType = "application/octet-stream"
            HttpContext.Current.Response.WriteFile(_FileInfo.FullName)
        Catch
        Finally
            ' Ends the response on every path, including the early Return and any error the Catch
            ' swallows, so no page markup follows.
            HttpContext.Current.Response.[End]()
        End Try
    End Sub
    
    Public Function SaveExternalHTMLPageToString(ByVal url As String) As String
        Dim pageHtml As String = ""
       
        Dim client As WebClient = New WebClient
        Dim utf8 As UTF8Encoding = New UTF8Encoding
        Try
            ' The bytes are always decoded as UTF-8, whatever charset the server declares. Any
            ' failure returns "".
            pageHtml = utf8.GetString(client.DownloadData(url))
            Return pageHtml
        Catch
            Return ""
        End Try
    End Function
    
    ''' <summary>
    ''' Downloads the whole resource into memory, then writes it to SaveFile, replacing an existing
    ''' file. Download and write errors reach the caller.
    ''' </summary>
    Public Sub SaveExternalFileToString(ByVal url As String, ByVal SaveFile As String)
        Dim fs As System.IO.FileStream
        Dim bw As System.IO.BinaryWriter
        Dim client As WebClient = New WebClient
        Dim data As Byte() = client.DownloadData(url)
        fs = New System.IO.FileStream(SaveFile, System.IO.FileMode.Create)
        bw = New System.IO.BinaryWriter(fs)
        bw.Write(data)
        bw.Close()
        fs.Close()
    End Sub

    Public Function SaveExternalHTMLPageWithPasswordToString(ByVal url As String, ByVal username As String, ByVal password As String, ByVal domain As String) As String
        Dim pageHtml As String = ""
        Dim client As WebClient = New WebClient
        Dim utf8 As UTF8Encoding = New UTF8Encoding
        ' The domain is passed to NetworkCredential alongside the user name and password.
        client.Credentials = New NetworkCredential(username, password, domain)
        Try
            pageHtml = utf8.GetString(client.DownloadData(url))
            Return pageHtml
        Catch ex As Exception
            Return ""
        End Try
    End Function
    
    ''' <summary>
    ''' 1536 gives "1.5 kB" and 3145728 gives "3 MB". The number is formatted with the current
    ''' culture, so a Czech culture prints "1,5 kB". Values below 1024, negatives included, are
    ''' returned in bytes.
    ''' </summary>
    Public Function GetFileSizeUserFriendly(ByVal iSize As Integer) As String
        If iSize < 1024 Then
            Return iSize & " B"
        ElseIf iSize < 1024 * 1024 Then
            Return Math.Round(iSize / 1024, 2) & " kB"
        Else
            Return Math.Round(iSize / 1024 / 1024, 2) & " MB"
        End If
    End Function
End Class
End Namespace
