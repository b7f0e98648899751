' Stand-in for the IIS URL Rewrite module, which Mono's ASP.NET does not have. It reads the rules
' of Web.config (system.webServer/rewrite/rules: match url, action type="Rewrite" url with {R:n},
' stopProcessing) and rewrites the request, so that RawUrl keeps the address the browser asked for
' while Url and QueryString show the rewritten one. A page's form then posts back to RawUrl, as it
' does under IIS.
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI
Imports System.Xml

Namespace UrlRewrite
    Public Class RewriteModule
        Implements IHttpModule

        Private Shared _Rules As List(Of Rule)

        Private Class Rule
            Public Pattern As Regex
            Public Url As String
            Public AppendQueryString As Boolean
            Public StopProcessing As Boolean
        End Class

        Public Sub Init(app As HttpApplication) Implements IHttpModule.Init
            AddHandler app.BeginRequest, AddressOf BeginRequest
            AddHandler app.PreRequestHandlerExecute, AddressOf PreRequestHandlerExecute
        End Sub

        Public Sub Dispose() Implements IHttpModule.Dispose
        End Sub

        Private Shared Function Rules() As List(Of Rule)
            If _Rules IsNot Nothing Then Return _Rules
            Dim list As New List(Of Rule)
            Dim doc As New XmlDocument
            doc.Load(HttpRuntime.AppDomainAppPath & "Web.config")
            For Each node As XmlElement In doc.SelectNodes("/configuration/system.webServer/rewrite/rules/rule")
                Dim match As XmlElement = node.SelectSingleNode("match")
                Dim action As XmlElement = node.SelectSingleNode("action")
                ' Only Rewrite actions are carried out here; IIS URL Rewrite also performs
                ' Redirect, CustomResponse and AbortRequest actions, and it checks a rule's
                ' conditions and its negate and patternSyntax attributes, none of which this stub
                ' reads.
                If action Is Nothing OrElse action.GetAttribute("type") <> "Rewrite" Then Continue For
                Dim options As RegexOptions = RegexOptions.None
                If match.GetAttribute("ignoreCase") <> "false" Then options = RegexOptions.IgnoreCase
                list.Add(New Rule With {
                    .Pattern = New Regex(match.GetAttribute("url"), options),
                    .Url = action.GetAttribute("url"),
                    .AppendQueryString = action.GetAttribute("appendQueryString") <> "false",
                    .StopProcessing = node.GetAttribute("stopProcessing") = "true"})
            Next
            _Rules = list
            Return list
        End Function

        Private Sub BeginRequest(sender As Object, e As EventArgs)
            Dim context As HttpContext = CType(sender, HttpApplication).Context
            ' IIS matches the path without its leading slash and without the query string.
            Dim path As String = context.Request.Path.TrimStart("/"c)
            Dim query As String = context.Request.Url.Query.TrimStart("?"c)
            Dim rewritten As Boolean = False
            For Each r As Rule In Rules()
                Dim m As Match = r.Pattern.Match(path)
                If Not m.Success Then Continue For
                Dim target As String = r.Url
                For i As Integer = m.Groups.Count - 1 To 0 Step -1
                    ' Only {R:n} back-references are filled in; IIS also expands {C:n} from
                    ' conditions and server variables such as {HTTP_HOST}.
                    target = target.Replace("{R:" & i & "}", m.Groups(i).Value)
                Next
                Dim targetQuery As String = ""
                If target.Contains("?") Then
                    targetQuery = target.Substring(target.IndexOf("?"c) + 1)
                    target = target.Substring(0, target.IndexOf("?"c))
                End If
                If r.AppendQueryString AndAlso query <> "" Then
                    targetQuery = If(targetQuery = "", query, targetQuery & "&" & query)
                End If
                path = target.TrimStart("/"c)
                query = targetQuery
                rewritten = True
                If r.StopProcessing Then Exit For
            Next
            If rewritten Then context.RewritePath("/" & path, "", query, False)
        End Sub

        Private Sub PreRequestHandlerExecute(sender As Object, e As EventArgs)
            Dim context As HttpContext = CType(sender, HttpApplication).Context
            Dim page As Page = TryCast(context.Handler, Page)
            If page Is Nothing Then Return
            AddHandler page.PreRender, Sub()
                                           If page.Form IsNot Nothing Then page.Form.Action = context.Request.RawUrl
                                       End Sub
        End Sub

    End Class
End Namespace
