' Stand-in for the Telerik UI for ASP.NET AJAX control library (Telerik.Web.UI), which no registry
' serves here: the types that only ZenvoTix/Localize.vb names, in methods no page calls. They carry
' just the members those lines set, so that the site compiles; they show nothing.

Imports System.Web.UI.WebControls

Namespace Telerik.Web.UI

    Public Class RadColorPicker
        Inherits WebControl

        Public ReadOnly Property Localization As New RadColorPickerLocalization
    End Class

    Public Class RadColorPickerLocalization
        Public Property ApplyButtonText As String
        Public Property BlankColorText As String
        Public Property CancelButtonText As String
        Public Property CurrentColorText As String
        Public Property CustomColor As String
        Public Property HexInputTitle As String
        Public Property HSBTabText As String
        Public Property HSVTabText As String
        Public Property NoColorText As String
        Public Property OkButtonText As String
        Public Property PickColorText As String
        Public Property RecentColors As String
        Public Property WebPaletteTabText As String
        Public Property HSBSliderDragText As String
        Public Property HSVSliderDragText As String
        Public Property RGBSlidersDecreaseText As String
        Public Property RGBSlidersDragText As String
        Public Property RGBSlidersIncreaseText As String
    End Class

    Public Class RadListBox
        Inherits WebControl

        Public ReadOnly Property Localization As New RadListBoxLocalization
    End Class

    Public Class RadListBoxLocalization
        Public Property AllToBottom As String
        Public Property AllToLeft As String
        Public Property AllToRight As String
        Public Property AllToTop As String
        Public Property Delete As String
        Public Property MoveDown As String
        Public Property MoveUp As String
        Public Property ToBottom As String
        Public Property ToLeft As String
        Public Property ToRight As String
        Public Property ToTop As String
    End Class

    Public Class RadTimePicker
        Inherits WebControl

        Public Property ShowPopupOnFocus As Boolean
        Public ReadOnly Property TimePopupButton As New TimePopupButton
        Public ReadOnly Property TimeView As New RadTimeView
    End Class

    Public Class TimePopupButton
        Public Property ToolTip As String
    End Class

    Public Class RadTimeView
        Public Property HeaderText As String
        ''' <summary>
        ''' These values are only stored here, and no list of times is built from them; in Telerik
        ''' the time view fills its list of selectable times from StartTime to EndTime, with one
        ''' entry per Interval.
        ''' </summary>
        Public Property StartTime As TimeSpan
        Public Property EndTime As TimeSpan
        Public Property Interval As TimeSpan
    End Class

    Public Class RadWindow
        Inherits WebControl

        Public ReadOnly Property Localization As New RadWindowLocalization
    End Class

    Public Class RadWindowLocalization
        Public Property Cancel As String
        Public Property Close As String
        Public Property Maximize As String
        Public Property Minimize As String
        Public Property No As String
        Public Property Yes As String
        Public Property OK As String
        Public Property Reload As String
    End Class

    <Flags>
    Public Enum ProgressIndicators
        None = 0
        TotalProgressBar = 1
        TotalProgress = 2
        TotalProgressPercent = 4
        RequestSize = 8
        TimeElapsed = 16
        TimeEstimated = 32
        TransferSpeed = 64
    End Enum

    Public Class RadProgressArea
        Inherits WebControl

        Public Property ProgressIndicators As ProgressIndicators
        Public ReadOnly Property Localization As New RadProgressAreaLocalization
    End Class

    Public Class RadProgressAreaLocalization
        Public Property CurrentFileName As String
        Public Property ElapsedTime As String
        Public Property EstimatedTime As String
        Public Property Total As String
        Public Property TotalFiles As String
        Public Property TransferSpeed As String
        Public Property Uploaded As String
        Public Property UploadedFiles As String
    End Class

End Namespace
