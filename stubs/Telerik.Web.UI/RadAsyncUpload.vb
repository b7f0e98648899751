' Stand-in for the Telerik UI for ASP.NET AJAX control library (Telerik.Web.UI), which no registry
' serves here: RadAsyncUpload as a plain <input type="file" multiple> sent with the form (the page
' gets multipart encoding). On the postback that carries files, the allowed ones are its
' UploadedFiles and FileUploaded is raised for each of them, after Load. When files are chosen the
' input calls the client function named by OnClientFilesUploaded, which is expected to post the form.

Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Telerik.Web.UI

    Public Class UploadedFile
        Private ReadOnly _posted As HttpPostedFile

        Public Sub New(posted As HttpPostedFile)
            _posted = posted
        End Sub

        ''' <summary>The name without the client's folder (some browsers send the full path).</summary>
        Public ReadOnly Property FileName As String
            Get
                Return Path.GetFileName(_posted.FileName)
            End Get
        End Property

        Public ReadOnly Property ContentLength As Integer
            Get
                Return _posted.ContentLength
            End Get
        End Property

        Public Sub SaveAs(fileName As String)
            _posted.SaveAs(fileName)
        End Sub
    End Class

    Public Class UploadedFileCollection
        Inherits Collection(Of UploadedFile)
    End Class

    Public Class FileUploadedEventArgs
        Inherits EventArgs

        Public ReadOnly Property File As UploadedFile

        Public Sub New(file As UploadedFile)
            Me.File = file
        End Sub
    End Class

    Public Class RadAsyncUploadLocalization
        Public Property Cancel As String
        Public Property Remove As String
        Public Property [Select] As String
    End Class

    Public Class RadAsyncUpload
        Inherits WebControl
        Implements IPostBackDataHandler

        Public Event FileUploaded(sender As Object, e As FileUploadedEventArgs)

        Public ReadOnly Property UploadedFiles As New UploadedFileCollection
        Public ReadOnly Property Localization As New RadAsyncUploadLocalization

        ''' <summary>Extensions such as ".jpg"; empty or Nothing lets every file in.</summary>
        Public Property AllowedFileExtensions As String()
            Get
                Return CType(ViewState("AllowedFileExtensions"), String())
            End Get
            Set(value As String())
                ViewState("AllowedFileExtensions") = value
            End Set
        End Property

        ''' <summary>Name of a client function, called with the input element when files are chosen.</summary>
        Public Property OnClientFilesUploaded As String
            Get
                Return CStr(If(ViewState("OnClientFilesUploaded"), ""))
            End Get
            Set(value As String)
                ViewState("OnClientFilesUploaded") = value
            End Set
        End Property

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            ' Files are not in the posted form fields, so ask for LoadPostData on the next postback.
            Page.RegisterRequiresPostBack(Me)
            If Page.Form IsNot Nothing Then Page.Form.Enctype = "multipart/form-data"
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "file")
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            writer.AddAttribute("multiple", "multiple")
            Dim allowed = AllowedFileExtensions
            If allowed IsNot Nothing AndAlso allowed.Length > 0 Then
                writer.AddAttribute("accept", String.Join(",", allowed))
            End If
            If Not String.IsNullOrEmpty(Localization.Select) Then
                writer.AddAttribute(HtmlTextWriterAttribute.Title, Localization.Select)
            End If
            If OnClientFilesUploaded <> "" Then
                writer.AddAttribute(HtmlTextWriterAttribute.Onchange, "if (this.files.length > 0) " & OnClientFilesUploaded & "(this);")
            End If
            writer.RenderBeginTag(HtmlTextWriterTag.Input)
            writer.RenderEndTag()
        End Sub

        Private Function IsAllowed(fileName As String) As Boolean
            Dim allowed = AllowedFileExtensions
            If allowed Is Nothing OrElse allowed.Length = 0 Then Return True
            Dim extension = Path.GetExtension(fileName)
            For Each a In allowed
                If String.Equals("." & a.TrimStart("."c), extension, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim files = Page.Request.Files
            UploadedFiles.Clear()
            For i = 0 To files.Count - 1
                If files.GetKey(i) <> UniqueID Then Continue For
                Dim posted = files(i)
                If posted Is Nothing OrElse posted.ContentLength = 0 OrElse posted.FileName = "" Then Continue For
                If Not IsAllowed(posted.FileName) Then Continue For
                UploadedFiles.Add(New UploadedFile(posted))
            Next
            Return UploadedFiles.Count > 0
        End Function

        ''' <summary>
        ''' Once per file, as the real control does. The site's handlers save all UploadedFiles
        ''' themselves and then redirect, so no further event is raised once the response is being
        ''' redirected: each file is saved once.
        ''' </summary>
        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            For Each file In UploadedFiles
                RaiseEvent FileUploaded(Me, New FileUploadedEventArgs(file))
                If Page.Response.IsRequestBeingRedirected Then Exit For
            Next
        End Sub

    End Class

End Namespace
