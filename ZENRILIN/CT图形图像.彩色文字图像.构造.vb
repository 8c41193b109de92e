' Members of CT图形图像.彩色文字图像 that its files use but no file declares: the constructor that
' creates the lists and sets the drawing defaults, the line-break tidying 代码文本 calls, and the
' background-colour state of the renderer (CT图形图像.彩色文字图像.绘制.vb).
Namespace ZENRILIN
    Partial Friend Class CT图形图像
        Partial Public Class 彩色文字图像

            Private _BgColor As Color
            Private _BgColorStart As Boolean
            ''' <summary>The Y position of each drawn line, filled by the renderer.</summary>
            Private ReadOnly 所有行Y坐标位置 As New List(Of Integer)

            Public Sub New()
                _items = New List(Of StringItem)
                块列表 = New List(Of 文本块)
                LinkList = New List(Of 链接)
                LinkEditorList = New List(Of 链接编辑)
                LinkImgList = New List(Of 图像链接)
                ChValueList = New List(Of 数值调整)
                _ImgsRct = New List(Of 图像信息)
                _字体 = SystemFonts.DefaultFont
                TextFont2 = _字体
                _文字颜色 = Color.Black
                _Color = Color.Black
                _描边颜色 = Color.White
                _LinkColor = Color.Blue
                _LinkHoverColor = Color.Red
                _链接下划线颜色 = Color.Blue
                _链接下划线 = _下划线.鼠标悬浮时显示
                _禁用文本颜色 = Color.Gray
                _文字透明度 = 1.0F
                _NextLine = True
                _文字清晰度 = Drawing.Text.TextRenderingHint.AntiAlias
                _图像清晰度 = Drawing2D.SmoothingMode.HighQuality
                _画布尺寸 = New Size(1, 1)
            End Sub

            ''' <summary>When True, 代码文本 turns every CR LF and lone CR into LF before parsing.</summary>
            Public Property 启用整理换行符 As Boolean

            Private Function 整理换行符(S As String) As String
                Return S.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
            End Function

            ''' <summary>A background colour tag. Its syntax is among the hidden strings and can't be told: no tag is taken for one.</summary>
            Private Function IsBackColorTag(S As String) As Boolean
                Return False
            End Function
        End Class
    End Class
End Namespace
