Option Strict On
Option Explicit On

Imports System

Namespace Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Web.Application.StronglyTypedResourceProxyBuilder", "14.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class ListBox
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resources.ListBox", Global.System.Reflection.Assembly.Load("App_GlobalResources"))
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
        '''  Looks up a localized string similar to Move all to bottom.
        '''</summary>
        Friend Shared ReadOnly Property AllToBottom() As String
            Get
                Return ResourceManager.GetString("AllToBottom", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Move all to left.
        '''</summary>
        Friend Shared ReadOnly Property AllToLeft() As String
            Get
                Return ResourceManager.GetString("AllToLeft", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Move all to right.
        '''</summary>
        Friend Shared ReadOnly Property AllToRight() As String
            Get
                Return ResourceManager.GetString("AllToRight", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Move all to top.
        '''</summary>
        Friend Shared ReadOnly Property AllToTop() As String
            Get
                Return ResourceManager.GetString("AllToTop", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Delete.
        '''</summary>
        Friend Shared ReadOnly Property Delete() As String
            Get
                Return ResourceManager.GetString("Delete", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Move down.
        '''</summary>
        Friend Shared ReadOnly Property MoveDown() As String
            Get
                Return ResourceManager.GetString("MoveDown", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Move up.
        '''</summary>
        Friend Shared ReadOnly Property MoveUp() As String
            Get
                Return ResourceManager.GetString("MoveUp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Move to bottom.
        '''</summary>
        Friend Shared ReadOnly Property ToBottom() As String
            Get
                Return ResourceManager.GetString("ToBottom", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Move to left.
        '''</summary>
        Friend Shared ReadOnly Property ToLeft() As String
            Get
                Return ResourceManager.GetString("ToLeft", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Move to right.
        '''</summary>
        Friend Shared ReadOnly Property ToRight() As String
            Get
                Return ResourceManager.GetString("ToRight", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Move to top.
        '''</summary>
        Friend Shared ReadOnly Property ToTop() As String
            Get
                Return ResourceManager.GetString("ToTop", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
