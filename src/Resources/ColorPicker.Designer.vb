Option Strict On
Option Explicit On

Imports System

Namespace Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Web.Application.StronglyTypedResourceProxyBuilder", "14.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class ColorPicker
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resources.ColorPicker", Global.System.Reflection.Assembly.Load("App_GlobalResources"))
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Apply.
        '''</summary>
        Friend Shared ReadOnly Property Apply() As String
            Get
                Return ResourceManager.GetString("Apply", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No Color.
        '''</summary>
        Friend Shared ReadOnly Property BlankColorText() As String
            Get
                Return ResourceManager.GetString("BlankColorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Cancel.
        '''</summary>
        Friend Shared ReadOnly Property CancelButtonText() As String
            Get
                Return ResourceManager.GetString("CancelButtonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Current color:.
        '''</summary>
        Friend Shared ReadOnly Property CurrentColorText() As String
            Get
                Return ResourceManager.GetString("CurrentColorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Custom Color.
        '''</summary>
        Friend Shared ReadOnly Property CustomColor() As String
            Get
                Return ResourceManager.GetString("CustomColor", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Edit Custom Color.
        '''</summary>
        Friend Shared ReadOnly Property HexInputTitle() As String
            Get
                Return ResourceManager.GetString("HexInputTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Drag to set hue and brightness.
        '''</summary>
        Friend Shared ReadOnly Property HSBSliderDragText() As String
            Get
                Return ResourceManager.GetString("HSBSliderDragText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to HSB.
        '''</summary>
        Friend Shared ReadOnly Property HSBTabText() As String
            Get
                Return ResourceManager.GetString("HSBTabText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Drag to set hue and saturation.
        '''</summary>
        Friend Shared ReadOnly Property HSVSliderDragText() As String
            Get
                Return ResourceManager.GetString("HSVSliderDragText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to HSV.
        '''</summary>
        Friend Shared ReadOnly Property HSVTabText() As String
            Get
                Return ResourceManager.GetString("HSVTabText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No color.
        '''</summary>
        Friend Shared ReadOnly Property NoColorText() As String
            Get
                Return ResourceManager.GetString("NoColorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to OK.
        '''</summary>
        Friend Shared ReadOnly Property OkButtonText() As String
            Get
                Return ResourceManager.GetString("OkButtonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Pick a Color.
        '''</summary>
        Friend Shared ReadOnly Property PickColorText() As String
            Get
                Return ResourceManager.GetString("PickColorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Recent Colors.
        '''</summary>
        Friend Shared ReadOnly Property RecentColors() As String
            Get
                Return ResourceManager.GetString("RecentColors", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Click to decrease.
        '''</summary>
        Friend Shared ReadOnly Property RGBSlidersDecreaseText() As String
            Get
                Return ResourceManager.GetString("RGBSlidersDecreaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Drag to set R, G, or B value.
        '''</summary>
        Friend Shared ReadOnly Property RGBSlidersDragText() As String
            Get
                Return ResourceManager.GetString("RGBSlidersDragText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Click to increase.
        '''</summary>
        Friend Shared ReadOnly Property RGBSlidersIncreaseText() As String
            Get
                Return ResourceManager.GetString("RGBSlidersIncreaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to System.
        '''</summary>
        Friend Shared ReadOnly Property WebPaletteTabText() As String
            Get
                Return ResourceManager.GetString("WebPaletteTabText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
