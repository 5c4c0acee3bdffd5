Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("XPTrackClient.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property CHECK_OUT() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CHECK_OUT", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CHECK_IN() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CHECK_IN", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NO_PIC() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NO_PIC", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ic_server_connected() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ic_server_connected", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ic_server_disconnected() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ic_server_disconnected", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CHANGE_MODE_NEW() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CHANGE_MODE_NEW", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SetZone() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SetZone", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TypeNameOrScanBadge1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TypeNameOrScanBadge1", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ReadyToScanItems21() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ReadyToScanItems21", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DELETE16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DELETE16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property asterisk() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("asterisk", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property add_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("add_16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icons8_increase_font_24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icons8_increase_font_24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icons8_decrease_font_24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icons8_decrease_font_24", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property xptrack() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("xptrack", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
