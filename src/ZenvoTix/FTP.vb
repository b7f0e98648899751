Imports System
Imports System.Net
Imports System.IO

Namespace ZenvoTix
''' <summary>
''' Wraps FtpWebRequest. Each method creates its own request for the full FTP URI in target and the
''' given credentials.
''' </summary>
Friend Class FTP
    ''' <summary>
    ''' Reads the whole local file into memory, sets ContentLength to its size and sends it in one
    ''' write. The transfer completes when GetResponse returns. An empty file gives bounds 0 To -1,
    ''' which is an empty array and an empty upload. A file larger than Int32.MaxValue bytes makes
    ''' Convert.ToInt32 throw.
    ''' </summary>
    Public Sub Upload(ByVal source As String, ByVal target As String, ByVal credential As NetworkCredential)
        Dim request As FtpWebRequest = FtpWebRequest.Create(target)
        request.Method = WebRequestMethods.Ftp.UploadFile
        request.Credentials = credential
 
        'Copy the contents of the file to the request stream.
        Dim sourceStream As FileStream = New FileStream(source, FileMode.Open)
        Dim fileContents(0 To Convert.ToInt32(sourceStream.Length - 1)) As Byte
        sourceStream.Read(fileContents, 0, fileContents.Length)
        sourceStream.Close()
        request.ContentLength = fileContents.Length
 
        Dim requestStream As Stream = request.GetRequestStream()
        requestStream.Write(fileContents, 0, fileContents.Length)
        requestStream.Close()
 
        Dim response As FtpWebResponse = request.GetResponse()
        response.Close()
    End Sub
 
    ''' <summary>
    ''' Every exception is ignored, so calling this for a directory that may already exist does not
    ''' throw.
    ''' </summary>
    Public Sub MakeDirectory(ByVal target As String, ByVal credential As NetworkCredential)
        Dim request As FtpWebRequest = FtpWebRequest.Create(target)
        request.Method = WebRequestMethods.Ftp.MakeDirectory
        request.Credentials = credential
        Try
            request.GetResponse().Close()
        Catch
        End Try
    End Sub
    
    ''' <summary>
    ''' Asks the server for the file size. Any reply means True, and status
    ''' ActionNotTakenFileUnavailable (550) means False. Any other WebException, including one
    ''' without a response, is rethrown.
    ''' </summary>
    Public Function FileExists(ByVal target As String, ByVal credential As NetworkCredential) As Boolean
        Dim request As FtpWebRequest = FtpWebRequest.Create(target)
        request.Credentials = credential
        request.Method = WebRequestMethods.Ftp.GetFileSize
 
        Try
            Dim response As FtpWebResponse = request.GetResponse
            response.Close()
            Return True
        Catch ex As WebException
            Dim response As FtpWebResponse = ex.Response
            If response IsNot Nothing AndAlso FtpStatusCode.ActionNotTakenFileUnavailable = response.StatusCode Then
                Return False
            End If
            Throw
        End Try
        
        Return True
    End Function
End Class
End Namespace
