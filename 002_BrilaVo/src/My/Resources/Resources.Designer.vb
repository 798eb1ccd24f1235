Option Strict On
Option Explicit On


Namespace My.Resources
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("BrilaVo.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property Issue() As String
            Get
                Return ResourceManager.GetString("Issue", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property noReplays() As String
            Get
                Return ResourceManager.GetString("noReplays", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property replay() As String
            Get
                Return ResourceManager.GetString("replay", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend ReadOnly Property Replys() As String
            Get
                Return ResourceManager.GetString("Replys", resourceCulture)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property Xianhua() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Xianhua", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property 导航关闭() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("导航关闭", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property 导航展开() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("导航展开", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property 布局11() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布局11", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property 布局111() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布局111", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property 布局211() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("布局211", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property 彩单选中() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("彩单选中", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property 彩单选中2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("彩单选中2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend ReadOnly Property 用户管理() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("用户管理", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
