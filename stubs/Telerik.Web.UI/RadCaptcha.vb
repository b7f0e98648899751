' Stand-in for the Telerik UI for ASP.NET AJAX control library (Telerik.Web.UI), which no registry
' serves here: RadCaptcha with only the invisible-text-box protection. It renders a text box that
' people do not see; a robot that fills every field fills it too, and then IsValid is False.

Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Telerik.Web.UI

    Public Class RadCaptcha
        Inherits WebControl

        Private ReadOnly Property HiddenFieldName As String
            Get
                Return UniqueID & "_hidden"
            End Get
        End Property

        ''' <summary>False when the hidden field came back filled.</summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                If Page Is Nothing OrElse Not Page.IsPostBack Then Return True
                Return String.IsNullOrEmpty(Page.Request.Form(HiddenFieldName))
            End Get
        End Property

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none")
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "text")
            writer.AddAttribute(HtmlTextWriterAttribute.Name, HiddenFieldName)
            writer.AddAttribute(HtmlTextWriterAttribute.Value, "")
            writer.AddAttribute(HtmlTextWriterAttribute.Tabindex, "-1")
            writer.AddAttribute(HtmlTextWriterAttribute.AutoComplete, "off")
            writer.RenderBeginTag(HtmlTextWriterTag.Input)
            writer.RenderEndTag()
        End Sub

    End Class

End Namespace
