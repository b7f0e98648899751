Imports System.Net
Imports System.Text
Imports System.IO

Namespace ZenvoTix
Public Class HTML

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
        Dim l As String
        Dim z, k As Integer
        Dim vr As Integer

        'CSS Font
        Do
            l = str.ToLower
            z = l.IndexOf("font-family:")
            k = z
            If z = -1 Then Exit Do

            Dim pr As String = ""
            Do
                If z = l.Length Then Exit Do
                pr = l.Substring(z, 1)
                If pr = """" Or pr = ";" Then Exit Do
                z = z + 1
            Loop

            If pr = ";" Then
                vr = z + 1
            Else
                vr = z
            End If

            str = str.Remove(k, vr - k)
        Loop

        'HTML FONT
        Do
            l = str.ToLower
            z = l.IndexOf("<font face")
            k = z
            If z = -1 Then Exit Do

            Dim pr As String = ""
            Do
                If z = l.Length Then Exit Do
                pr = l.Substring(z, 1)
                If pr = ">" Then Exit Do
                z = z + 1
            Loop

            If pr = ">" Then vr = z + 1 Else vr = z
            str = str.Remove(k, vr - k)
        Loop


        'HTML FONT
        Do
            l = str.ToLower
            z = l.IndexOf("<font size")
            k = z
            If z = -1 Then Exit Do

            Dim pr As String = ""
            Do
                If z = l.Length Then Exit Do
                pr = l.Substring(z, 1)
                If pr = ">" Then Exit Do
                z = z + 1
            Loop

            If pr = ">" Then vr = z + 1 Else vr = z
            str = str.Remove(k, vr - k)
        Loop

        str = RegularExpressions.Regex.Replace(str, "</font>", "", RegularExpressions.RegexOptions.IgnoreCase)

        'CSS Font face
        Do
            l = str.ToLower
            z = l.IndexOf("@font-face")
            k = z
            If z = -1 Then Exit Do

            Dim pr As String = ""
            Do
                If z = l.Length Then Exit Do
                pr = l.Substring(z, 1)
                If pr = "}" Then Exit Do
                z = z + 1
            Loop

            If pr = "}" Then vr = z + 1 Else vr = z
            str = str.Remove(k, vr - k)
        Loop

        Return str
    End Function

    Public Function SaveExternalHTMLPageToString(ByVal url As String) As String
        Dim pg As String = ""
        Dim wr As New WebClient
        Dim utf As New UTF8Encoding()
        Try
            pg = utf.GetString(wr.DownloadData(url))
            Return pg
        Catch
            Return ""
        End Try
    End Function
    Public Sub SaveExternalFileToString(ByVal url As String, ByVal SaveFile As String)
        Dim pg As String = ""
        Dim wr As New WebClient

        Dim data As Byte() = wr.DownloadData(url)
        Dim tempStream As New FileStream(SaveFile, FileMode.Create)
        Dim binaryWriter As New BinaryWriter(tempStream)
        binaryWriter.Write(data)
        binaryWriter.Close()
        tempStream.Close()

    End Sub

    Public Function SaveExternalHTMLPageWithPasswordToString(ByVal url As String, ByVal username As String, ByVal password As String, ByVal domain As String) As String
        Dim pg As String = ""
        Dim wr As New WebClient
        Dim utf As New UTF8Encoding()

        wr.Credentials = New NetworkCredential(username, password, domain)
        Try
            pg = utf.GetString(wr.DownloadData(url))
            Return pg
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Class
End Namespace
