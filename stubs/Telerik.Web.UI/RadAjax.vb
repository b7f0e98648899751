' Stand-in for the Telerik UI for ASP.NET AJAX control library (Telerik.Web.UI), which no registry
' serves here: the AJAX controls without AJAX. RadAjaxPanel renders its content in a <div> followed
' by the ResponseScripts added during this request, and raises AjaxRequest for a full postback
' whose event target is the panel (__doPostBack(panel's UniqueID, argument)). It is not a naming
' container, so the IDs inside it stay as they are. RadAjaxLoadingPanel renders its content hidden;
' RadScriptManager and RadAjaxManager render nothing.

Imports System.Collections.Generic
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Telerik.Web.UI

    Public Class AjaxRequestEventArgs
        Inherits EventArgs

        Public ReadOnly Property Argument As String

        Public Sub New(argument As String)
            Me.Argument = argument
        End Sub
    End Class

    Public Class RadAjaxPanel
        Inherits Panel
        Implements IPostBackEventHandler

        Public Event AjaxRequest(sender As Object, e As AjaxRequestEventArgs)

        ''' <summary>Scripts to run in the page sent back for this request.</summary>
        Public ReadOnly Property ResponseScripts As New List(Of String)

        Public Property LoadingPanelID As String
            Get
                Return CStr(If(ViewState("LoadingPanelID"), ""))
            End Get
            Set(value As String)
                ViewState("LoadingPanelID") = value
            End Set
        End Property

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            ' Makes the page emit __doPostBack, which client code calls to post to the panel.
            Page.ClientScript.GetPostBackEventReference(Me, "")
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            MyBase.RenderContents(writer)
            For Each script In ResponseScripts
                writer.AddAttribute(HtmlTextWriterAttribute.Type, "text/javascript")
                writer.RenderBeginTag(HtmlTextWriterTag.Script)
                writer.Write(script)
                writer.RenderEndTag()
            Next
        End Sub

        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            RaiseEvent AjaxRequest(Me, New AjaxRequestEventArgs(eventArgument))
        End Sub

    End Class

    Public Class RadAjaxLoadingPanel
        Inherits Panel

        Public Property Skin As String

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none")
        End Sub
    End Class

    Public Class RadScriptManager
        Inherits Control

        Protected Overrides Sub Render(writer As HtmlTextWriter)
        End Sub
    End Class

    Public Class RadAjaxManager
        Inherits Control

        Protected Overrides Sub Render(writer As HtmlTextWriter)
        End Sub
    End Class

End Namespace
