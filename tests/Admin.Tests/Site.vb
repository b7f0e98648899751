Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite
Imports Xunit

' Starts the site as the README's start command does, on a new database and photo folder.
Public Class SiteFixture
    Implements IDisposable

    Public Const Root As String = "http://localhost:17330"
    Public ReadOnly Data As String = Path.Combine(Path.GetTempPath(), "admin-tests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _Process As Process

    Public Sub New()
        Dim repo As String = AppContext.BaseDirectory
        Do Until File.Exists(Path.Combine(repo, "start.sh"))
            repo = Path.GetDirectoryName(repo.TrimEnd("/"c))
        Loop
        Dim info As New ProcessStartInfo("bash", Path.Combine(repo, "start.sh"))
        info.Environment("ADMIN_DATA") = Data
        info.Environment("ADMIN_NO_BUILD") = "1"
        info.RedirectStandardOutput = True
        _Process = Process.Start(info)
        Do
            Dim line As String = _Process.StandardOutput.ReadLine()
            If line Is Nothing Then Throw New Exception("the site did not start")
            If line.StartsWith("Admin: ") Then Exit Do
        Loop
    End Sub

    Public ReadOnly Property FotoPath As String
        Get
            Return Path.Combine(Data, "Projekty", "Admin", "www", "foto")
        End Get
    End Property

    ' Runs SQL on the site's database directly, for rows that no page writes.
    Public Function Sql(command As String, ParamArray values As Object()) As Object
        Using c As New SqliteConnection("Data Source=" & Path.Combine(Data, "admin.db") & ";Pooling=False;Default Timeout=10")
            c.Open()
            Using cmd As SqliteCommand = c.CreateCommand()
                cmd.CommandText = command
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("$p" & i, values(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _Process.Kill(True)
        _Process.WaitForExit()
    End Sub
End Class

<CollectionDefinition("Site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of SiteFixture)
End Class

' A browser: keeps cookies, follows redirects, posts a page's form back with its fields.
Public Class Browser
    Private ReadOnly _Client As HttpClient
    Public Html As String = ""
    Public Url As Uri

    Public Sub New()
        Dim handler As New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = False}
        _Client = New HttpClient(handler)
    End Sub

    Public Function [Get](address As String) As String
        Return Send(New HttpRequestMessage(HttpMethod.Get, New Uri(New Uri(SiteFixture.Root), address)))
    End Function

    ' Follows redirects within the site; one to another host ends there, with Url showing it.
    Private Function Send(request As HttpRequestMessage) As String
        If Url IsNot Nothing Then request.Headers.Referrer = Url
        Dim response As HttpResponseMessage = _Client.Send(request)
        Url = request.RequestUri
        Do While CInt(response.StatusCode) \ 100 = 3
            Url = New Uri(Url, response.Headers.Location)
            If Url.Authority <> New Uri(SiteFixture.Root).Authority Then Html = "" : Return Html
            response = _Client.Send(New HttpRequestMessage(HttpMethod.Get, Url))
        Loop
        Html = response.Content.ReadAsStringAsync().Result
        If response.StatusCode <> HttpStatusCode.OK Then Throw New Exception(CInt(response.StatusCode) & " " & Url.ToString & vbLf & Regex.Replace(Regex.Replace(Html, "(?s)<style.*?</style>|<[^>]*>", ""), "\s*\n\s*", vbLf))
        Return Html
    End Function

    ' The form's fields as the browser would send them: hidden and text inputs, checked boxes,
    ' text areas and the selected options.
    Public Function Fields() As Dictionary(Of String, String)
        Dim f As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input\b[^>]*>", RegexOptions.IgnoreCase)
            Dim type As String = Attr(m.Value, "type").ToLower()
            Dim name As String = Attr(m.Value, "name")
            If name = "" OrElse type = "submit" OrElse type = "button" OrElse type = "file" OrElse type = "image" Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not Regex.IsMatch(m.Value, "\bchecked\b", RegexOptions.IgnoreCase) Then Continue For
            f(name) = If(type = "checkbox" AndAlso Attr(m.Value, "value") = "", "on", Attr(m.Value, "value"))
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea\b([^>]*)>(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            f(Attr(m.Groups(1).Value, "name")) = WebUtility.HtmlDecode(m.Groups(2).Value.TrimStart(ControlChars.Lf).TrimStart(ControlChars.Cr, ControlChars.Lf))
        Next
        For Each m As Match In Regex.Matches(Html, "<select\b([^>]*)>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim opt As Match = Regex.Match(m.Groups(2).Value, "<option\b[^>]*\bselected\b[^>]*>", RegexOptions.IgnoreCase)
            If Not opt.Success Then opt = Regex.Match(m.Groups(2).Value, "<option\b[^>]*>", RegexOptions.IgnoreCase)
            If opt.Success Then f(Attr(m.Groups(1).Value, "name")) = Attr(opt.Value, "value")
        Next
        Return f
    End Function

    ' Posts the form back; button is the name of the clicked button (or "" for a script's
    ' submit), values override fields, files are (field name, file name, bytes).
    Public Function Post(button As String, Optional values As Dictionary(Of String, String) = Nothing, Optional files As (Name As String, FileName As String, Content As Byte())() = Nothing) As String
        Dim f As Dictionary(Of String, String) = Fields()
        If values IsNot Nothing Then
            For Each kv In values
                If kv.Value Is Nothing Then f.Remove(kv.Key) Else f(kv.Key) = kv.Value
            Next
        End If
        If button <> "" Then f(button) = "x"
        Dim action As String = WebUtility.HtmlDecode(Attr(Regex.Match(Html, "<form\b[^>]*>", RegexOptions.IgnoreCase).Value, "action"))
        Dim request As New HttpRequestMessage(HttpMethod.Post, New Uri(Url, action))
        If files Is Nothing Then
            request.Content = New FormUrlEncodedContent(f)
        Else
            Dim content As New MultipartFormDataContent()
            For Each kv In f
                content.Add(New StringContent(kv.Value), kv.Key)
            Next
            For Each file In files
                content.Add(New ByteArrayContent(file.Content), file.Name, file.FileName)
            Next
            request.Content = content
        End If
        Return Send(request)
    End Function

    ' What dragging rows or items does: SortTable/SortUL post the element ids ("sort{id}") in
    ' their new order to the panel ajaxSort through the hidden field hSort.
    Public Function Reorder(ParamArray elementIds As String()) As String
        Return Post("", Forms.Values("__EVENTTARGET", "ajaxSort", Name("hSort"), String.Join(",", elementIds)))
    End Function

    ' The name attribute of the first field whose id or name ends with the given control id.
    Public Function Name(controlId As String) As String
        Dim m As Match = Regex.Match(Html, "<(input|textarea|select)\b[^>]*\bname=""([^""]*\$)?" & Regex.Escape(controlId) & """", RegexOptions.IgnoreCase)
        If Not m.Success Then Throw New Exception("no field " & controlId & " in " & Url.ToString)
        Return Attr(m.Value & ">", "name")
    End Function

    Public Shared Function Attr(tag As String, attribute As String) As String
        Dim m As Match = Regex.Match(tag, "\b" & attribute & "=""([^""]*)""", RegexOptions.IgnoreCase)
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), "")
    End Function

    Public Function Login(Optional user As String = "admin", Optional password As String = Passwords.Admin) As String
        [Get]("/Prihlasit.html")
        Return Post("cmdPrihlasit", New Dictionary(Of String, String) From {{"txtUserName", user}, {"txtPassword", password}})
    End Function
End Class

' What the tests of the sections share.
Public Module Forms
    Public Function Values(ParamArray pairs As String()) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i As Integer = 0 To pairs.Length - 1 Step 2
            d(pairs(i)) = pairs(i + 1)
        Next
        Return d
    End Function

    ' A unique heading, so that a test finds its own rows among those of other tests.
    Public Function Unique(prefix As String) As String
        Return prefix & " " & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ' DirectoryDelete leaves files younger than one second, so a delete waits that long after an upload.
    Public Sub WaitForFilesToAge()
        Threading.Thread.Sleep(1100)
    End Sub

    ' The id of the table row "sort{id}" that shows the text, or 0.
    Public Function RowId(html As String, text As String) As Integer
        Dim m As Match = Regex.Match(html, "<tr id=""sort(\d+)"">(?:(?!</tr>).)*?" & Regex.Escape(text), RegexOptions.Singleline)
        Return If(m.Success, CInt(m.Groups(1).Value), 0)
    End Function

    ' The ids of the rows or items "sort{id}" in their order.
    Public Function RowIds(html As String, tag As String) As List(Of Integer)
        Return Regex.Matches(html, "<" & tag & " id=""sort(\d+)""").Select(Function(m) CInt(m.Groups(1).Value)).ToList()
    End Function
End Module

Public Module Passwords
    Public Const Admin As String = "Sprava-2026"
End Module

' A small valid PNG picture for uploads.
Public Module Pictures
    Public Function Png(width As Integer, height As Integer) As Byte()
        Dim raw As New IO.MemoryStream()
        For y As Integer = 0 To height - 1
            raw.WriteByte(0)
            For x As Integer = 0 To width - 1
                raw.Write({CByte(x Mod 256), CByte(y Mod 256), 128}, 0, 3)
            Next
        Next
        Dim packed As New IO.MemoryStream()
        Using z As New IO.Compression.ZLibStream(packed, IO.Compression.CompressionLevel.Optimal, True)
            z.Write(raw.ToArray(), 0, CInt(raw.Length))
        End Using
        Dim result As New IO.MemoryStream()
        result.Write({137, 80, 78, 71, 13, 10, 26, 10}, 0, 8)
        Dim header As Byte() = {0, 0, 0, 0, 0, 0, 0, 0, 8, 2, 0, 0, 0}
        BigEndian(CUInt(width)).CopyTo(header, 0)
        BigEndian(CUInt(height)).CopyTo(header, 4)
        Chunk(result, "IHDR", header)
        Chunk(result, "IDAT", packed.ToArray())
        Chunk(result, "IEND", {})
        Return result.ToArray()
    End Function

    Private Function BigEndian(value As UInteger) As Byte()
        Return {CByte((value >> 24) And 255), CByte((value >> 16) And 255), CByte((value >> 8) And 255), CByte(value And 255)}
    End Function

    Private Sub Chunk(png As IO.Stream, type As String, data As Byte())
        Dim typed As Byte() = Text.Encoding.ASCII.GetBytes(type).Concat(data).ToArray()
        Dim crc As UInteger = &HFFFFFFFFUI
        For Each b As Byte In typed
            crc = crc Xor b
            For k As Integer = 1 To 8
                crc = If((crc And 1UI) <> 0, (crc >> 1) Xor &HEDB88320UI, crc >> 1)
            Next
        Next
        png.Write(BigEndian(CUInt(data.Length)), 0, 4)
        png.Write(typed, 0, typed.Length)
        png.Write(BigEndian(crc Xor &HFFFFFFFFUI), 0, 4)
    End Sub
End Module
