Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Mortal_Online_Launcher.Resources", GetType(Resources).Assembly)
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
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        Friend ReadOnly Property MeterEmpty() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MeterEmpty", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property MeterFull() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MeterFull", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property MusicPauseMoOff() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MusicPauseMoOff", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property MusicPauseMoOver() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MusicPauseMoOver", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property MusicPlayMoOff() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MusicPlayMoOff", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property MusicPlayMoOver() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MusicPlayMoOver", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property OptionsMoOff() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OptionsMoOff", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property OptionsMoOver() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OptionsMoOver", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property PlayDisabled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PlayDisabled", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property PlayMoDown() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PlayMoDown", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property PlayMoOff() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PlayMoOff", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property PlayMoOver() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PlayMoOver", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property QuitMoDown() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("QuitMoDown", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property QuitMoOff() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("QuitMoOff", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property QuitMoOver() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("QuitMoOver", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ScrollBarDownMoDown() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ScrollBarDownMoDown", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ScrollBarDownMoOff() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ScrollBarDownMoOff", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ScrollBarDownMoOver() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ScrollBarDownMoOver", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ScrollBarSliderMoDown() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ScrollBarSliderMoDown", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ScrollBarSliderMoOff() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ScrollBarSliderMoOff", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ScrollBarSliderMoOver() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ScrollBarSliderMoOver", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ScrollBarUpMoDown() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ScrollBarUpMoDown", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ScrollBarUpMoOff() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ScrollBarUpMoOff", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ScrollBarUpMoOver() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ScrollBarUpMoOver", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property background() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("background", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property music() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("music", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property NowEngine() As String
            Get
                Return ResourceManager.GetString("NowEngine", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
