Option Strict On
Option Explicit On

' The project's resources (My/Resources.resx). The images are blank placeholders for the
' pictures the source does not ship.
Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property 雨() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("雨", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 雾() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("雾", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 雪() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("雪", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 雷雨() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("雷雨", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 晴() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("晴", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 多云() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("多云", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 雨夹雪() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("雨夹雪", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 冰雹() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("冰雹", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 晴转多云() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("晴转多云", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 多云转阴() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("多云转阴", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 尘() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("尘", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 寒冷() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("寒冷", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 冰() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("冰", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 沙() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("沙", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 龙卷风() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("龙卷风", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 窗体阴影() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("窗体阴影", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TV节点拖动阴影() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TV节点拖动阴影", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 图标() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("图标", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ' The table of the StrConv stand-in (stubs/VbStrConv/StrConv.vb), My/Resources/简繁字符.txt: line 1 the
        ' pairs simplified, traditional (Unihan kTraditionalVariant), line 2 traditional, simplified (kSimplifiedVariant).
        Friend ReadOnly Property 简繁字符() As String
            Get
                Return ResourceManager.GetString("简繁字符", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
