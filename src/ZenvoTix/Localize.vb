Imports System.Web.UI.WebControls
Imports Admin.ZenvoTix
Imports System.Web.UI

Imports Telerik.Web.UI
Imports Telerik.Web.UI.Upload
Imports Telerik.Web.UI.Widgets

Namespace ZenvoTix
''' <summary>
''' Applies text and behaviour settings to Telerik controls. Each method only sets properties on the
''' control passed in, so the changes show on that control's next render.
''' </summary>
Public Class Localize
    
    ''' <summary>
    ''' Copies each ColorPicker label, button and slider text from the ColorPicker resource strings.
    ''' </summary>
    Public Sub ColorPicker(ByVal control As RadColorPicker)
        control.Localization.ApplyButtonText = Resources.ColorPicker.Apply
        control.Localization.BlankColorText = Resources.ColorPicker.BlankColorText
        control.Localization.CancelButtonText = Resources.ColorPicker.CancelButtonText
        control.Localization.CurrentColorText = Resources.ColorPicker.CurrentColorText
        control.Localization.CustomColor = Resources.ColorPicker.CustomColor
        control.Localization.HexInputTitle = Resources.ColorPicker.HexInputTitle
        control.Localization.HSBTabText = Resources.ColorPicker.HSBTabText
        control.Localization.HSVTabText = Resources.ColorPicker.HSVTabText
        control.Localization.NoColorText = Resources.ColorPicker.NoColorText
        control.Localization.OkButtonText = Resources.ColorPicker.OkButtonText
        control.Localization.PickColorText = Resources.ColorPicker.PickColorText
        control.Localization.RecentColors = Resources.ColorPicker.RecentColors
        control.Localization.WebPaletteTabText = Resources.ColorPicker.WebPaletteTabText
        control.Localization.HSBSliderDragText = Resources.ColorPicker.HSBSliderDragText
        control.Localization.HSVSliderDragText = Resources.ColorPicker.HSVSliderDragText
        control.Localization.RGBSlidersDecreaseText = Resources.ColorPicker.RGBSlidersDecreaseText
        control.Localization.RGBSlidersDragText = Resources.ColorPicker.RGBSlidersDragText
        control.Localization.RGBSlidersIncreaseText = Resources.ColorPicker.RGBSlidersIncreaseText
    End Sub

    ''' <summary>
    ''' Sets the move, transfer and delete button texts of a list box from the ListBox resource
    ''' strings.
    ''' </summary>
    Public Sub ListBox(ByVal control As RadListBox)
        control.Localization.AllToBottom = Resources.ListBox.AllToBottom
        control.Localization.AllToLeft = Resources.ListBox.AllToLeft
        control.Localization.AllToRight = Resources.ListBox.AllToRight
        control.Localization.AllToTop = Resources.ListBox.AllToTop
        control.Localization.Delete = Resources.ListBox.Delete
        control.Localization.MoveDown = Resources.ListBox.MoveDown
        control.Localization.MoveUp = Resources.ListBox.MoveUp
        control.Localization.ToBottom = Resources.ListBox.ToBottom
        control.Localization.ToLeft = Resources.ListBox.ToLeft
        control.Localization.ToRight = Resources.ListBox.ToRight
        control.Localization.ToTop = Resources.ListBox.ToTop
    End Sub
    
    ''' <summary>
    ''' Opens the calendar as soon as the input gets focus and enables the Today button in fast
    ''' navigation. It also takes the button captions and out-of-range message from the
    ''' RadDatePicker resources and blanks the popup button tooltip.
    ''' </summary>
    Public Sub DatePicker(ByVal control As RadDatePicker)
        control.ShowPopupOnFocus = True
        control.Calendar.FastNavigationSettings.EnableTodayButtonSelection = True
        control.Calendar.FastNavigationSettings.OkButtonCaption = Resources.RadDatePicker.OK
        control.Calendar.FastNavigationSettings.DateIsOutOfRangeMessage = Resources.RadDatePicker.DateIsOutOfRangeMessage
        control.Calendar.FastNavigationSettings.CancelButtonCaption = Resources.RadDatePicker.Storno
        control.Calendar.FastNavigationSettings.TodayButtonCaption = Resources.RadDatePicker.Today
        control.DatePopupButton.ToolTip = ""
    End Sub
    
    ''' <summary>
    ''' StartTime and Interval decide which times the list offers. For example, start 08:00 with
    ''' interval 00:30 offers 08:00, 08:30, 09:00 and onward toward iEndTime. The header text and
    ''' the button tooltip are blanked.
    ''' </summary>
    Public Sub RadTimePicker(ByVal s As RadTimePicker, ByVal iStartTime As TimeSpan, ByVal iEndTime As TimeSpan, ByVal iInterval As TimeSpan)
        s.ShowPopupOnFocus = True
        s.TimePopupButton.ToolTip = ""
        s.TimeView.HeaderText = ""
        s.TimeView.StartTime = iStartTime
        s.TimeView.EndTime = iEndTime
        s.TimeView.Interval = iInterval
    End Sub
    
    ''' <summary>
    ''' Sets the Window command and dialog button texts from the Window resource strings.
    ''' </summary>
    Public Sub Window(ByVal control As RadWindow)
        control.Localization.Cancel = Resources.Window.Cancel
        control.Localization.Close = Resources.Window.Close
        control.Localization.Maximize = Resources.Window.Maximize
        control.Localization.Minimize = Resources.Window.Minimize
        control.Localization.No = Resources.Window.No
        control.Localization.Yes = Resources.Window.Yes
        control.Localization.OK = Resources.Window.OK
        control.Localization.Reload = Resources.Window.Reload
    End Sub

    Public Sub ProgressArea(ByVal prg As RadProgressArea)
        ' The flags are combined with bitwise Or. The area shows the total progress bar, amount
        ' and percent, request size, elapsed and estimated time, and transfer speed.
        prg.ProgressIndicators = ProgressIndicators.TotalProgressBar Or ProgressIndicators.TotalProgress Or ProgressIndicators.TotalProgressPercent Or ProgressIndicators.RequestSize Or ProgressIndicators.TimeElapsed Or ProgressIndicators.TimeEstimated Or ProgressIndicators.TransferSpeed
        ' These labels are fixed Czech strings rather than resource lookups, so they stay the same
        ' under every UI culture.
        prg.Localization.CurrentFileName = "Jméno souboru"
        prg.Localization.ElapsedTime = "Uplynulý čas"
        prg.Localization.EstimatedTime = "Odhadovaný čas"
        prg.Localization.Total = "Celkem"
        prg.Localization.TotalFiles = "Počet souborů"
        prg.Localization.TransferSpeed = "Přenosová rychlost"
        prg.Localization.Uploaded = "Přeneseno"
        prg.Localization.UploadedFiles = "Přeneseno souborů"
    End Sub

    ''' <summary>
    ''' Sets the Cancel, Remove and Select texts of the upload control to fixed Czech strings.
    ''' </summary>
    Public Sub RadAsyncUpload(ByVal upload As RadAsyncUpload)
        upload.Localization.Cancel = "Ukončit"
        upload.Localization.Remove = "Odstranit"
        upload.Localization.Select = "Vybrat"
    End Sub

    
End Class
End Namespace
