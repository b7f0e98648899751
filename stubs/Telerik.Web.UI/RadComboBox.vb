' Stand-in for the Telerik UI for ASP.NET AJAX control library (Telerik.Web.UI), which no registry
' serves here: RadComboBox as a <select>. Its items are kept in view state, so items filled only on
' the first load survive postbacks; the selected value is kept in control state, so a postback can
' tell whether it changed even when view state is off. SelectedIndexChanged is raised when the posted
' value differs from the one rendered; AutoPostBack posts the form when the selection changes.

Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Telerik.Web.UI

    Public Class RadComboBoxItem
        Public Property Text As String = ""
        Public Property Value As String = ""

        Public Sub New()
        End Sub

        Public Sub New(text As String, value As String)
            Me.Text = text
            Me.Value = value
        End Sub
    End Class

    Public Class RadComboBoxItemCollection
        Inherits Collection(Of RadComboBoxItem)
    End Class

    Public Class RadComboBoxSelectedIndexChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Value As String

        Public Sub New(value As String)
            Me.Value = value
        End Sub
    End Class

    <ParseChildren(True), PersistChildren(False)>
    Public Class RadComboBox
        Inherits WebControl
        Implements IPostBackDataHandler

        Private ReadOnly _items As New RadComboBoxItemCollection
        Private _selectedValue As String = ""
        Private _postedValue As String

        Public Event SelectedIndexChanged(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs)

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Items As RadComboBoxItemCollection
            Get
                Return _items
            End Get
        End Property

        Public Property AutoPostBack As Boolean
            Get
                Return CBool(If(ViewState("AutoPostBack"), False))
            End Get
            Set(value As Boolean)
                ViewState("AutoPostBack") = value
            End Set
        End Property

        ''' <summary>
        ''' The item whose value was selected; the first item when none matches (a select shows and
        ''' posts its first option then).
        ''' </summary>
        Public ReadOnly Property SelectedItem As RadComboBoxItem
            Get
                For Each item In _items
                    If item.Value = _selectedValue Then Return item
                Next
                If _items.Count > 0 Then Return _items(0)
                Return Nothing
            End Get
        End Property

        ''' <summary>May be set before the items are added.</summary>
        Public Property SelectedValue As String
            Get
                Dim item = SelectedItem
                If item Is Nothing Then Return _selectedValue
                Return item.Value
            End Get
            Set(value As String)
                _selectedValue = If(value, "")
            End Set
        End Property

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Select
            End Get
        End Property

        Protected Overrides Sub OnInit(e As EventArgs)
            MyBase.OnInit(e)
            Page.RegisterRequiresControlState(Me)
        End Sub

        Protected Overrides Function SaveControlState() As Object
            Return New Pair(MyBase.SaveControlState(), SelectedValue)
        End Function

        Protected Overrides Sub LoadControlState(savedState As Object)
            Dim p = CType(savedState, Pair)
            MyBase.LoadControlState(p.First)
            _selectedValue = CStr(p.Second)
        End Sub

        Protected Overrides Function SaveViewState() As Object
            Dim saved(_items.Count * 2 - 1) As String
            For i = 0 To _items.Count - 1
                saved(i * 2) = _items(i).Text
                saved(i * 2 + 1) = _items(i).Value
            Next
            Return New Pair(MyBase.SaveViewState(), saved)
        End Function

        Protected Overrides Sub LoadViewState(savedState As Object)
            Dim p = CType(savedState, Pair)
            MyBase.LoadViewState(p.First)
            Dim saved = CType(p.Second, String())
            _items.Clear()
            For i = 0 To saved.Length - 1 Step 2
                _items.Add(New RadComboBoxItem(saved(i), saved(i + 1)))
            Next
        End Sub

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            If AutoPostBack Then Page.ClientScript.GetPostBackEventReference(Me, "")
        End Sub

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            If AutoPostBack Then
                writer.AddAttribute(HtmlTextWriterAttribute.Onchange, Page.ClientScript.GetPostBackEventReference(Me, ""))
            End If
            MyBase.AddAttributesToRender(writer)
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            Dim selected = SelectedItem
            For Each item In _items
                writer.AddAttribute(HtmlTextWriterAttribute.Value, item.Value)
                If item Is selected Then writer.AddAttribute(HtmlTextWriterAttribute.Selected, "selected")
                writer.RenderBeginTag(HtmlTextWriterTag.Option)
                writer.WriteEncodedText(item.Text)
                writer.RenderEndTag()
            Next
        End Sub

        Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim posted = postCollection(postDataKey)
            If posted Is Nothing Then Return False
            Dim changed = posted <> SelectedValue
            _selectedValue = posted
            _postedValue = posted
            Return changed
        End Function

        ''' <summary>
        ''' Raised after Load, with the posted value: the page may have set SelectedValue again
        ''' during Load.
        ''' </summary>
        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs(_postedValue))
        End Sub

    End Class

End Namespace
