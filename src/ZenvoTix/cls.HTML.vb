Imports System.Net
Imports System.Text
Imports System.IO

Namespace ZenvoTix
Public Class HTML

    ''' <summary>
    ''' Drops every character from each "&lt;" through the next "&gt;", both included, so
    ''' "a&lt;b&gt;c&lt;/b&gt;d" becomes "acd". A "&lt;" with no later "&gt;" removes the rest of
    ''' the string, while a "&gt;" with no earlier "&lt;" is kept.
    ''' </summary>
    Public Function OdstranitHTMLzTXT(ByVal str As String) As String
        Dim c As Char
        Dim retStr As String = ""
        Dim znacka As Boolean = False

        For Each c In str
            If c.ToString = "<" Then znacka = True
            If znacka = False Then retStr = retStr & c.ToString
            If c.ToString = ">" Then znacka = False
        Next
        Return retStr
    End Function

    Public Function OdstranitFontZHTML(ByVal str As String) As String
        Dim sTextLowcase As String
        Dim iPos, iStart As Integer
        Dim iEnd As Integer

        'CSS Font
        Do
            sTextLowcase = str.ToLower
            iPos = sTextLowcase.IndexOf("font-family:")
            iStart = iPos
            If iPos = -1 Then Exit Do

            Dim sChar As String = ""
            Do
                If iPos = sTextLowcase.Length Then Exit Do
                sChar = sTextLowcase.Substring(iPos, 1)
                If sChar = """" Or sChar = ";" Then Exit Do
                iPos = iPos + 1
            Loop

            ' A semicolon ends the declaration and is removed with it. A double quote, which
            ' closes a style attribute, is kept. For style="color:red;font-family:Arial",
            ' font-family:Arial is removed, leaving style="color:red;".
            If sChar = ";" Then
                iEnd = iPos + 1
            Else
                iEnd = iPos
            End If

            str = str.Remove(iStart, iEnd - iStart)
        Loop

        'HTML FONT
        Do
            sTextLowcase = str.ToLower
            iPos = sTextLowcase.IndexOf("<font face")
            iStart = iPos
            If iPos = -1 Then Exit Do

            Dim sChar As String = ""
            Do
                If iPos = sTextLowcase.Length Then Exit Do
                sChar = sTextLowcase.Substring(iPos, 1)
                If sChar = ">" Then Exit Do
                iPos = iPos + 1
            Loop

            ' The tag is removed up to and including its ">", and an unclosed tag is removed to
            ' the end of the text.
            If sChar = ">" Then iEnd = iPos + 1 Else iEnd = iPos
            str = str.Remove(iStart, iEnd - iStart)
        Loop


        'HTML FONT
        Do
            sTextLowcase = str.ToLower
            iPos = sTextLowcase.IndexOf("<font size")
            iStart = iPos
            If iPos = -1 Then Exit Do

            Dim sChar As String = ""
            Do
                If iPos = sTextLowcase.Length Then Exit Do
                sChar = sTextLowcase.Substring(iPos, 1)
                If sChar = ">" Then Exit Do
                iPos = iPos + 1
            Loop

            If sChar = ">" Then iEnd = iPos + 1 Else iEnd = iPos
            str = str.Remove(iStart, iEnd - iStart)
        Loop

        str = RegularExpressions.Regex.Replace(str, "</font>", "", RegularExpressions.RegexOptions.IgnoreCase)

        'CSS Font face
        Do
            sTextLowcase = str.ToLower
            iPos = sTextLowcase.IndexOf("@font-face")
            iStart = iPos
            If iPos = -1 Then Exit Do

            Dim sChar As String = ""
            Do
                If iPos = sTextLowcase.Length Then Exit Do
                sChar = sTextLowcase.Substring(iPos, 1)
                If sChar = "}" Then Exit Do
                iPos = iPos + 1
            Loop

            ' The rule is removed through its closing brace, or to the end of the text if it has
            ' none.
            If sChar = "}" Then iEnd = iPos + 1 Else iEnd = iPos
            str = str.Remove(iStart, iEnd - iStart)
        Loop

        Return str
    End Function

    ''' <summary>
    ''' Decodes the downloaded bytes as UTF-8 whatever charset the server declares. Any failure
    ''' returns an empty string, the same result as an empty page.
    ''' </summary>
    Public Function SaveExternalHTMLPageToString(ByVal url As String) As String
        Dim pageHtml As String = ""
        Dim client As New WebClient
        Dim utf8 As New UTF8Encoding()
        Try
            pageHtml = utf8.GetString(client.DownloadData(url))
            Return pageHtml
        Catch
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Downloads url fully into memory and writes the bytes to the file SaveFile, replacing any
    ''' existing file. Errors propagate to the caller.
    ''' </summary>
    Public Sub SaveExternalFileToString(ByVal url As String, ByVal SaveFile As String)
        Dim client As New WebClient

        Dim data As Byte() = client.DownloadData(url)
        Dim tempStream As New FileStream(SaveFile, FileMode.Create)
        Dim binaryWriter As New BinaryWriter(tempStream)
        binaryWriter.Write(data)
        binaryWriter.Close()
        tempStream.Close()

    End Sub

    ''' <summary>
    ''' Works like SaveExternalHTMLPageToString but sends the given user name, password and domain
    ''' as credentials.
    ''' </summary>
    Public Function SaveExternalHTMLPageWithPasswordToString(ByVal url As String, ByVal username As String, ByVal password As String, ByVal domain As String) As String
        Dim pageHtml As String = ""
        Dim client As New WebClient
        Dim utf8 As New UTF8Encoding()

        client.Credentials = New NetworkCredential(username, password, domain)
        Try
            pageHtml = utf8.GetString(client.DownloadData(url))
            Return pageHtml
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Class
End Namespace
