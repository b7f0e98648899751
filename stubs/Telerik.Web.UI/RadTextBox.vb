' Stand-in for the Telerik UI for ASP.NET AJAX control library (Telerik.Web.UI), which no registry
' serves here: RadTextBox and RadNumericTextBox as plain ASP.NET text boxes. Text is kept over
' postbacks by TextBox itself; TextMode, MaxLength, Focus and the rest come with it.

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Telerik.Web.UI

    Public Class RadTextBox
        Inherits TextBox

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

    ''' <summary>The callers read and write the number as Text, so it is a text box as well.</summary>
    Public Class RadNumericTextBox
        Inherits TextBox
    End Class

End Namespace
