' Stand-in for ASP.NET Web Optimization (Microsoft.AspNet.Web.Optimization, System.Web.Optimization.dll),
' which no registry serves here: script bundles without bundling. Scripts.Render writes one
' <script> tag per file of the bundle, in the order they were included, and leaves out files that
' are not on disk. Nothing is joined or minified, so EnableOptimizations changes nothing.

Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Text
Imports System.Web

Namespace System.Web.Optimization

    Public Class ScriptBundle
        Public ReadOnly Property Path As String
        Friend ReadOnly Property Files As New List(Of String)

        Public Sub New(virtualPath As String)
            Path = virtualPath
        End Sub

        Public Function Include(ParamArray virtualPaths As String()) As ScriptBundle
            Files.AddRange(virtualPaths)
            Return Me
        End Function
    End Class

    Public Class BundleCollection
        Inherits Collection(Of ScriptBundle)

        Friend Function GetBundleFor(virtualPath As String) As ScriptBundle
            For Each bundle In Me
                If String.Equals(bundle.Path, virtualPath, StringComparison.OrdinalIgnoreCase) Then Return bundle
            Next
            Return Nothing
        End Function
    End Class

    Public NotInheritable Class BundleTable
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Bundles As New BundleCollection
        Public Shared Property EnableOptimizations As Boolean
    End Class

    Public NotInheritable Class Scripts
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Script tags for the files of each named bundle; a path that names no bundle stands for
        ''' itself.
        ''' </summary>
        Public Shared Function Render(ParamArray paths As String()) As HtmlString
            Dim html As New StringBuilder
            For Each p In paths
                Dim bundle = BundleTable.Bundles.GetBundleFor(p)
                Dim files As IEnumerable(Of String) = If(bundle Is Nothing, {p}, bundle.Files)
                For Each file In files
                    If Not Exists(file) Then Continue For
                    html.Append("<script src=""").Append(HttpUtility.HtmlAttributeEncode(VirtualPathUtility.ToAbsolute(file))).Append("""></script>").Append(vbCrLf)
                Next
            Next
            Return New HtmlString(html.ToString())
        End Function

        Private Shared Function Exists(virtualPath As String) As Boolean
            Dim context = HttpContext.Current
            If context Is Nothing Then Return True
            Return IO.File.Exists(context.Server.MapPath(virtualPath))
        End Function
    End Class

End Namespace
