' Stand-in for CKEditor for ASP.NET (CKEditor.NET.dll), which no registry serves here: the rich-text
' editor as a plain multi-line text area. Its Text (HTML) is kept over postbacks by TextBox itself.

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace CKEditor.NET

    Public Class CKEditorControl
        Inherits TextBox

        Public Sub New()
            TextMode = TextBoxMode.MultiLine
        End Sub

        ' Mono's TextBox indents a text area's content with a tab, which the browser would post back
        ' as part of the text; the content is written as it is.
        Protected Overrides Sub Render(writer As HtmlTextWriter)
            If TextMode <> TextBoxMode.MultiLine Then MyBase.Render(writer) : Return
            AddAttributesToRender(writer)
            writer.RenderBeginTag(HtmlTextWriterTag.Textarea)
            writer.InnerWriter.Write(vbCrLf & HttpUtility.HtmlEncode(Text))
            writer.RenderEndTag()
        End Sub
    End Class

End Namespace
