' Draws tagged rich text onto a caller's Graphics and turns the same markup into plain display
' text. Each 绘制到Graphic overload calls Reset first, which clears the markup, text color, stroke
' and shadow. It then sets the canvas size, draw region, offset and colors, and assigns 代码文本. That
' setter parses the markup through LoadStrings and builds the plain text. Block styles are
' extracted next, and MakeOutBitmapToGraphic2 renders last. 提取显示文本 reuses the setter only to
' obtain plain text, so it replaces the instance's parsed state as well.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Namespace ZENRILIN
Partial Friend Class CT图形图像
    Partial Public Class 彩色文字图像
        Public Property 绘制描边() As Boolean
            Get
                Return _绘制描边
            End Get
            Set(ByVal value As Boolean)
                _绘制描边 = value
            End Set
        End Property
        Public Property 字符间距() As Integer
            Get
                Return _字符间距
            End Get
            Set(ByVal value As Integer)
                _字符间距 = value
            End Set
        End Property
        Public Property 字符行距() As Integer
            Get
                Return _字符行距
            End Get
            Set(ByVal value As Integer)
                _字符行距 = value
            End Set
        End Property
        Public Property 文字清晰度() As TextRenderingHint
            Get
                Return _文字清晰度
            End Get
            Set(ByVal value As TextRenderingHint)
                _文字清晰度 = value
            End Set
        End Property
        Public Property 图像清晰度() As SmoothingMode
            Get
                Return _图像清晰度
            End Get
            Set(ByVal value As SmoothingMode)
                _图像清晰度 = value
            End Set
        End Property
        Public Property 画布尺寸() As Size
            Get
                Return _画布尺寸
            End Get
            Set(ByVal value As Size)
                _画布尺寸 = value
            End Set
        End Property
        ''' <summary>
        ''' Any exception while parsing or reading the text gives an empty string instead of
        ''' propagating.
        ''' </summary>
        Friend Function 提取显示文本(ByVal 代码文本A As String) As String
            Try
                Me.代码文本 = 代码文本A
                提取显示文本 = Me.显示文本
            Catch ex As Exception
                提取显示文本 = ""
                Exit Try
            End Try
        End Function
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property 显示文本() As String
            Get
                Return _OutputText
            End Get
        End Property
        ''' <summary>
        ''' Joins each parsed item's Value in list order with no separator. If an exception occurs,
        ''' _OutputText keeps its previous content.
        ''' </summary>
        Private Sub 去除标签()
            Dim SList As List(Of String) = New List(Of String)
            Dim i As Integer
            Try
                For i = 0 To Me._items.Count - 1
                    SList.Add(Me._items(i).Value)
                Next
                _OutputText = String.Join("", SList.ToArray)
            Catch ex As Exception
            End Try
        End Sub
        <System.ComponentModel.Browsable(False)> _
        Public Property 代码文本(Optional ByVal 清理缓存 As Boolean = False) As String
            Get
                Return Me._Text2
            End Get
            Set(ByVal value As String)
                ' _Text2 keeps the raw input for the getter. _Text gets the working copy that is
                ' parsed.
                Me._Text2 = value
                If Me._Text2 Is Nothing Then
                    ' A Nothing value returns here, so the link lists, parsed items and display
                    ' text from the previous markup stay as they were.
                    Return
                End If
                ' Rewrites "[DS.font" to "[font" so both spellings parse as the same tag.
                Me._Text = value.Replace("[DS.font", "[font")
                If Me.启用整理换行符 Then
                    Me._Text = Me.整理换行符(Me._Text)
                End If
                ' Link lists are cleared before LoadStrings runs, so links from earlier markup do
                ' not accumulate.
                Me.LinkEditorList.Clear()
                Me.LinkList.Clear()
                Me.LoadStrings()
                Me.去除标签()
            End Set
        End Property
        ''' <summary>
        ''' Scans ChValueList in order and returns the first control that has any bound rectangle
        ''' containing Pt. It returns Nothing if no rectangle matches or an exception occurs.
        ''' </summary>
        Friend Function 获取指定坐标处的数值调整控件(ByVal Pt As Point) As 数值调整
            Try
                For Each item As 数值调整 In ChValueList
                    For Each Rct As Rectangle In item.Bounds
                        If Rct.Contains(Pt) Then
                            Return item
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        <System.ComponentModel.Description("在指定的Graphic上绘制指定文字,此方法不支持投影效果")> _
        Friend Sub 绘制到Graphic(ByVal G As Graphics, ByVal 绘制区域 As Rectangle, ByVal _代码文本 As String, Optional ByVal 禁止重设绘制区域 As Boolean = True, Optional ByVal 绘制禁用灰色文本 As Boolean = False)
            ' Reset runs first because it overwrites markup, color, stroke and shadow, so every
            ' setting below must come after it. In this overload the text color stays black from
            ' Reset.
            Me.Reset()
            Me.画布尺寸 = 绘制区域.Size
            Me._drawRegion = 绘制区域
            ' The region's location becomes the drawing offset. For example, a region at (10, 20)
            ' shifts output by those amounts.
            Me._OffSet = 绘制区域.Location
            Me._绘制禁用颜色 = 绘制禁用灰色文本
            Me.代码文本 = _代码文本
            ' Called after the markup is assigned, so styles are extracted from the same text that
            ' was just parsed.
            Me.提取所有块样式(_代码文本)
            Me.MakeOutBitmapToGraphic2(G, 禁止重设绘制区域)
        End Sub
        <System.ComponentModel.Description("在指定的Graphic上绘制指定文字,此方法不支持投影效果")> _
        Friend Sub 绘制到Graphic(ByVal G As Graphics, ByVal 绘制区域 As Rectangle, ByVal _代码文本 As String, ByVal _文字颜色 As Color, Optional ByVal 禁止重设绘制区域 As Boolean = True, Optional ByVal 绘制禁用灰色文本 As Boolean = False)
            Me.Reset()
            Me.画布尺寸 = 绘制区域.Size
            Me._绘制禁用颜色 = 绘制禁用灰色文本
            Me._drawRegion = 绘制区域
            Me._OffSet = 绘制区域.Location
            Me.文字颜色 = _文字颜色
            Me.代码文本 = _代码文本
            Me.提取所有块样式(_代码文本)
            Me.MakeOutBitmapToGraphic2(G, 禁止重设绘制区域)
        End Sub
        ''' <summary>
        ''' Empties the cache that 获取指定坐标处的数值调整控件 searches. After this call, hit tests return
        ''' Nothing until the list is filled again.
        ''' </summary>
        Friend Sub 清理CHValue缓存()
            ChValueList.Clear()
        End Sub
        <System.ComponentModel.Description("在指定的Graphic上绘制指定文字,此方法不支持投影效果")> _
        Friend Sub 绘制到Graphic(ByVal G As Graphics, ByVal 绘制区域 As Rectangle, ByVal _代码文本 As String, ByVal _文字颜色 As Color, ByVal _描边颜色 As Color, Optional ByVal 禁止重设绘制区域 As Boolean = True, Optional ByVal 绘制禁用灰色文本 As Boolean = False)
            Me.Reset()
            Me.画布尺寸 = 绘制区域.Size
            Me._drawRegion = 绘制区域
            Me._绘制禁用颜色 = 绘制禁用灰色文本
            Me._OffSet = 绘制区域.Location
            Me.文字颜色 = _文字颜色
            ' Only this overload turns stroke on; Reset turns it off again on the next draw.
            Me.绘制描边 = True
            Me.描边颜色 = _描边颜色
            Me.代码文本 = _代码文本
            Me.提取所有块样式(_代码文本)
            Me.MakeOutBitmapToGraphic2(G, 禁止重设绘制区域)
        End Sub
        ''' <summary>
        ''' Assigning "" runs the full markup setter, clearing the link lists and reparsing empty
        ''' text. _绘制禁用颜色 and 描边颜色 are not reset here.
        ''' </summary>
        Private Sub Reset()
            Me.画布尺寸 = New Size(1, 1)
            Me.代码文本 = ""
            Me._drawRegion = Nothing
            Me._OffSet = New Point(0, 0)
            Me.文字颜色 = Color.Black
            Me.绘制描边 = False
            Me.绘制阴影 = False
        End Sub


        Public Property 字体() As Font
            Get
                Return Me._字体
            End Get
            Set(ByVal value As Font)
                Me._字体 = value
            End Set
        End Property
        Public Property 描边颜色() As Color
            Get
                Return Me._描边颜色
            End Get
            Set(ByVal value As Color)
                Me._描边颜色 = value
            End Set
        End Property


    End Class
End Class
End Namespace
