' Holds the style settings of the coloured-text image as plain properties over backing fields, and
' declares the events it offers for links, images and text-block visibility. Every setter is a
' bare assignment, with no range check, no redraw and no change event, so new values only matter
' when other code next reads them. 重置样式 sets the running style state back to its defaults, and it
' takes the colour from 文字颜色 at the moment it is called.
Namespace ZENRILIN
    Partial Friend Class CT图形图像
        Partial Public Class 彩色文字图像
            ''' <summary>
            ''' 自定义语法，当鼠标离开控件时的颜色
            ''' </summary>
            Friend Event MouseOutChValue As MouseOutChValueEventHandler
            ''' <summary>
            ''' Stored as given, with no limits. Negative or zero values are kept as they are.
            ''' </summary>
            Public Property 链接下划线偏移 As Integer
                Get
                    Return _LinkLineOffSet
                End Get
                Set(ByVal value As Integer)
                    _LinkLineOffSet = value
                End Set
            End Property
            Public Property 链接下划线颜色 As Color
                Get
                    Return _链接下划线颜色
                End Get
                Set(ByVal value As Color)
                    _链接下划线颜色 = value
                End Set
            End Property
            ''' <summary>
            ''' 与阴影大小相乘计算
            ''' </summary>
            Public Property 阴影浓度 As Integer
                Get
                    Return _阴影浓度
                End Get
                Set(ByVal value As Integer)
                    _阴影浓度 = value
                End Set
            End Property
            ''' <summary>
            ''' X-偏向右,Y-偏向下
            ''' </summary>
            Public Property 阴影偏移量 As Point
                Get
                    Return _阴影偏移量
                End Get
                Set(ByVal value As Point)
                    _阴影偏移量 = value
                End Set
            End Property
            ''' <summary>
            ''' Per the 阴影浓度 note, this value is multiplied by that one. Zero in either one gives a
            ''' product of zero.
            ''' </summary>
            Public Property 阴影大小 As Integer
                Get
                    Return _阴影大小
                End Get
                Set(ByVal value As Integer)
                    _阴影大小 = value
                End Set
            End Property
            ''' <summary>
            ''' This is the only public event here. The other image, link and visibility events are
            ''' Friend, so only code in the same assembly can handle them.
            ''' </summary>
            Public Event 请求Img元素 As 请求Img元素EventHandler
            ''' <summary>
            ''' 当前文字前自定义图片未渲染到方法中,需要在调用时自行渲染
            ''' </summary>
            Friend Event 请求Img元素2 As 请求Img元素2EventHandler
            Friend Event 创建链接 As 创建链接EventHandler
            Friend Event 创建图像 As 创建图像EventHandler
            Friend Event 创建图像链接 As 创建图像链接EventHandler
            ''' <summary>
            ''' 创建链接与图像后如果有文本块则会创建可见性更改事件
            ''' </summary>
            Friend Event 文本块可见性更改 As 文本块可见性更改EventHandler
            ''' <summary>
            ''' Passes the block on to handlers of 文本块可见性更改. RaiseEvent does nothing if no handler
            ''' is attached, so calling it with no subscriber is harmless.
            ''' </summary>
            Private Sub _文本块可见性更改(ByVal 块 As 文本块)
                RaiseEvent 文本块可见性更改(块)
            End Sub
            Public Property 禁用文本颜色 As Color
                Get
                    Return _禁用文本颜色
                End Get
                Set(ByVal value As Color)
                    _禁用文本颜色 = value
                End Set
            End Property

            ''' <summary>
            ''' The backing field here is 处理访问键符号1, not an underscore name like the other
            ''' properties.
            ''' </summary>
            Public Property 处理访问键符号 As Boolean
                Get
                    Return 处理访问键符号1
                End Get
                Set(ByVal value As Boolean)
                    处理访问键符号1 = value
                End Set
            End Property
            Public Property 链接下划线 As _下划线
                Get
                    Return _链接下划线
                End Get
                Set(ByVal value As _下划线)
                    _链接下划线 = value
                End Set
            End Property
            Public Property 链接颜色 As Color
                Get
                    Return _LinkColor
                End Get
                Set(ByVal value As Color)
                    _LinkColor = value
                End Set
            End Property
            Public Property 左上角偏移量 As Point
                Get
                    Return _OffSet
                End Get
                Set(ByVal value As Point)
                    _OffSet = value
                End Set
            End Property
            ''' <summary>
            ''' Only the flag is kept here. This accessor does not encode or decode any text.
            ''' </summary>
            Public Property Base64文本模式 As Boolean
                Get
                    Return _base64Mode
                End Get
                Set(ByVal value As Boolean)
                    _base64Mode = value
                End Set
            End Property
            ''' <summary>
            ''' Reads and writes the field DS表格行居中对齐, so a search for a matching underscore field
            ''' will not find it.
            ''' </summary>
            Public Property 行居中对齐 As Boolean
                Get
                    Return DS表格行居中对齐
                End Get
                Set(ByVal value As Boolean)
                    DS表格行居中对齐 = value
                End Set
            End Property
            Public Property 换行 As Boolean
                Get
                    Return _NextLine
                End Get
                Set(ByVal value As Boolean)
                    _NextLine = value
                End Set
            End Property

            Public Sub 重置样式()
                ' Copies the colour that 文字颜色 holds now. If 文字颜色 later changes from red to blue,
                ' _Color stays red until this method runs again.
                Me._Color = Me.文字颜色
                ' The start flags and style flags are set to False together, so no colour, font or
                ' link state carries over into the text after a reset.
                Me._ColorStart = False
                Me._Link = False
                Me._Bold = False
                Me._Italic = False
                Me._FontStart = False
                Me._Underline = False
            End Sub
            ''' <summary>
            ''' 添加图像块信息可直接插入到绘制中
            ''' </summary>
            Public ReadOnly Property 图像列表 As List(Of 图像信息)
                Get
                    ' Returns the field's own list, not a copy. Items a caller adds or removes
                    ' change the list this object holds.
                    Return _ImgsRct
                End Get
            End Property
            ''' <summary>
            ''' Setting this does not change the current running colour _Color. That only happens on
            ''' the next call to 重置样式.
            ''' </summary>
            Public Property 文字颜色 As Color
                Get
                    Return _文字颜色
                End Get
                Set(ByVal value As Color)
                    _文字颜色 = value
                End Set
            End Property
        End Class
    End Class
End Namespace
