' Stand-in for the Telerik UI for ASP.NET AJAX control library (Telerik.Web.UI), which no registry
' serves here: RadDatePicker as the browser's own date input (<input type="date">). SelectedDate is
' kept in view state and read again from the posted value. The popup settings that
' ZenvoTix/Localize.vb sets are kept but have nothing to show.

Imports System.Collections.Specialized
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Telerik.Web.UI

    Public Class RadDatePicker
        Inherits WebControl
        Implements IPostBackDataHandler

        Private Const DateFormat As String = "yyyy-MM-dd"

        Public Property ShowPopupOnFocus As Boolean
        Public ReadOnly Property Calendar As New RadCalendar
        Public ReadOnly Property DatePopupButton As New DatePopupButton

        Public Property SelectedDate As Nullable(Of DateTime)
            Get
                Return CType(ViewState("SelectedDate"), Nullable(Of DateTime))
            End Get
            Set(value As Nullable(Of DateTime))
                If value.HasValue Then
                    ViewState("SelectedDate") = value.Value
                Else
                    ViewState.Remove("SelectedDate")
                End If
            End Set
        End Property

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Input
            End Get
        End Property

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "date")
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            If SelectedDate.HasValue Then
                writer.AddAttribute(HtmlTextWriterAttribute.Value, SelectedDate.Value.ToString(DateFormat, CultureInfo.InvariantCulture))
            End If
            MyBase.AddAttributesToRender(writer)
        End Sub

        Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim posted = postCollection(postDataKey)
            If posted Is Nothing Then Return False
            Dim parsed As DateTime
            If DateTime.TryParseExact(posted, DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
                SelectedDate = parsed
            Else
                SelectedDate = Nothing
            End If
            ' Always False, so RaisePostDataChangedEvent is never called and a changed date is
            ' never reported; Telerik's RadDatePicker raises SelectedDateChanged when the posted
            ' date differs from the one it had.
            Return False
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub

    End Class

    Public Class RadCalendar
        Public ReadOnly Property FastNavigationSettings As New FastNavigationSettings
    End Class

    Public Class FastNavigationSettings
        Public Property EnableTodayButtonSelection As Boolean
        Public Property OkButtonCaption As String
        Public Property DateIsOutOfRangeMessage As String
        Public Property CancelButtonCaption As String
        Public Property TodayButtonCaption As String
    End Class

    Public Class DatePopupButton
        Public Property ToolTip As String
    End Class

End Namespace
