' Exposes the designer-visible settings of the CALNONOR user control and builds the markup strings
' its text parser reads. Each property setter stores its value in a backing field and then re-runs
' ApplyLayout, calls HandleLinkClick with the point (-1,-1), or does both; when both run, layout
' comes first. The shared Build functions join tag fragments into one string whose closing markers
' are a bare tag name plus ">" with no opening "<". The append methods edit the control's Text,
' and GetLinkRegions searches the link editors held in DSL.
Imports System.ComponentModel

Namespace ZENRILIN
Partial Friend Class CALNONOR
    Inherits UserControl

    ''' <summary>
    ''' 用于定义控件和图片之间的边距以及图片要切割的部分
    ''' </summary>
    <MergableProperty(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    <TypeConverter(GetType(DirectDesigner))> _
    Public Property CropMargin As 图形图像.切割边距
        Get
            Return Me._边距
        End Get
        Set(value As 图形图像.切割边距)
            Me._边距 = value
            ' Passes the fixed point (-1,-1) rather than a real cursor position; the same call
            ' ends most setters here, after the new value is stored.
            HandleLinkClick(New Point(-1, -1))
        End Set
    End Property

    ''' <summary>
    ''' 子控件和背景的内边边缘距离
    ''' </summary>
    <MergableProperty(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    <TypeConverter(GetType(DirectDesigner))> _
    Public Property Padding As 内部边距
        Get
            Return _内部边距
        End Get
        Set(value As 内部边距)
            _内部边距 = value
            ' ApplyLayout runs before HandleLinkClick, so the latter runs against a layout already
            ' recomputed from the new padding.
            ApplyLayout()
            HandleLinkClick(New Point(-1, -1))
        End Set
    End Property

    ''' <summary>
    ''' 背景图片(&将自动根据控件大小进行切割)
    ''' </summary>
    Public Function GetImage() As Bitmap
        Return _hitTestCache
    End Function

    ''' <summary>
    ''' 背景图片(&将自动根据控件大小进行切割)
    ''' </summary>
    Public Sub SetImage(ByVal b As Bitmap)
        _hitTestCache = b
        HandleLinkClick(New Point(-1, -1))
    End Sub

    ''' <summary>
    ''' DefaultValue only tells the designer when to serialize the property; it does not set the
    ''' backing field to 1.
    ''' </summary>
    <DefaultValue(1)> _
    Public Property Zoom As Single
        Get
            Return Me._lineHeightScale
        End Get
        Set(ByVal s As Single)
            Me._lineHeightScale = s
            HandleLinkClick(New Point(-1, -1))
        End Set
    End Property

    <DefaultValue(0)> _
    Public Property SelectionIndex() As Integer
        Get
            Return Me._baseOffset2
        End Get
        Set(ByVal value As Integer)
            ' Unlike most setters here, this one never calls HandleLinkClick and only relayouts
            ' when AutoSize is on; with AutoSize off the value is stored and nothing else happens.
            Me._baseOffset2 = value
            If Me.AutoSize Then
                ApplyLayout()
            End If
        End Set
    End Property

    <DefaultValue(False)> _
    Public Property AutoWrap As Boolean
        Get
            Return Me._autoWrap
        End Get
        Set(ByVal s As Boolean)
            Me._autoWrap = s
            ' AccessibleName is captured into _accessibleText before the layout is recomputed.
            _accessibleText = Me.AccessibleName
            ApplyLayout()
            HandleLinkClick(New Point(-1, -1))
        End Set
    End Property

    <DefaultValue(0)> _
    Public Property Alignment As Integer
        Get
            Return Me._alignment
        End Get
        Set(ByVal value As Integer)
            Me._alignment = value
            ' The value is also pushed into DSL.行居中对齐, so the parser state follows this property,
            ' while the getter still reads the local field.
            DSL.行居中对齐 = _alignment
            HandleLinkClick(New Point(-1, -1))
        End Set
    End Property

    ''' <summary>
    ''' 追加文本
    ''' </summary>
    ''' <param name="文本">要追加的文本</param>
    Public Sub AppendLinkText(文本 As String)
        ' _isReadOnly is raised only for the duration of the Text assignment and lowered right
        ' after it.
        _isReadOnly = True
        Me.Text = Me.Text & 文本
        _isReadOnly = False
    End Sub

    ''' <summary>
    ''' 追加文本，已有内容时加入分隔
    ''' </summary>
    ''' <param name="文本">要追加的文本</param>
    Public Sub AppendStyledText(文本 As String)
        _isReadOnly = True
        ' Both branches yield 文本 unchanged, because the format's first argument is an empty
        ' string; e.g. Text "ab" plus "c" becomes "abc".
        Me.Text = Me.Text & If(Len(Me.Text) = 0, 文本, String.Format("{0}{1}", "", 文本))
        _isReadOnly = False
    End Sub

    Public Shared Function BuildColorTag(节点 As Object, 文本 As Object, 颜色 As Object, 用户名称 As Color) As String
        Dim li As New List(Of String)
        ' The colour attribute is 文本 and 颜色 concatenated; a non-empty 用户名称 such as
        ' FromArgb(255,0,0) adds 用户颜色="255,0,0", and its alpha is dropped.
        li.Add($"<标签_多行文本_用户 颜色=""{文本}{颜色}""{If(用户名称 <> Color.Empty, $" 用户颜色=""{用户名称.R},{用户名称.G},{用户名称.B}""", "")}>")
        li.Add(节点)
        li.Add("链接>")
        Return Join(li.ToArray, "")
    End Function
    Public Shared Function BuildLinkTag(节点 As Object, 文本 As Object, 颜色 As Object) As String
        ' Same shape as BuildColorTag minus the user colour; e.g. 文本 "a" and 颜色 "b" give 颜色="ab".
        Return Join(New List(Of String) From {$"<标签_多行文本_链接 颜色=""{文本}{颜色}"">", 节点, "链接>"}.ToArray, "")
    End Function

    ''' <summary>
    ''' 生成链接文本
    ''' </summary>
    ''' <param name="节点">名称</param>
    ''' <param name="颜色">链接显示颜色</param>
    Public Shared Function BuildTag(节点 As Object, 颜色 As Object) As String
        ' Here the colour attribute holds only 颜色.
        Return Join(New List(Of String) From {$"<标签_多行文本_链接 颜色=""{颜色}"">", 节点, "链接>"}.ToArray, "")
    End Function

    ''' <summary>
    ''' 生成修饰文本 (粗体、斜体、下划线)
    ''' </summary>
    ''' <param name="节点"></param>
    ''' <param name="颜色"></param>
    ''' <param name="样式"></param>
    Public Shared Function BuildFormattedTag(节点 As Object, 颜色 As Color, 样式 As FontStyle) As String
        Dim li As New List(Of String)
        ' IsEmpty is true only for Color.Empty, so explicit black still produces a colour tag
        ' written as "0,0,0"; alpha is never written.
        If Not 颜色.IsEmpty Then
            li.Add($"<标签_多行文本_颜色 颜色=""{颜色.R},{颜色.G},{颜色.B}"">")
        End If
        If 样式.HasFlag(FontStyle.Bold) Then
            li.Add("<标签_多行文本_粗体>")
        End If
        If 样式.HasFlag(FontStyle.Italic) Then
            li.Add("<标签_多行文本_倾斜>")
        End If
        If 样式.HasFlag(FontStyle.Underline) Then
            li.Add("<标签_多行文本_下划线>")
        End If
        li.Add(节点)
        ' Closers follow the same bold, italic, underline order as the openers, with the colour
        ' closer last; e.g. Bold|Underline, empty colour, node "x" gives
        ' <标签_多行文本_粗体><标签_多行文本_下划线>x粗体>下划线>.
        If 样式.HasFlag(FontStyle.Bold) Then
            li.Add("粗体>")
        End If
        If 样式.HasFlag(FontStyle.Italic) Then
            li.Add("倾斜>")
        End If
        If 样式.HasFlag(FontStyle.Underline) Then
            li.Add("下划线>")
        End If
        If Not 颜色.IsEmpty Then
            li.Add("颜色>")
        End If
        Return Join(li.ToArray, "")
    End Function

    ''' <summary>
    ''' 生成颜色修饰标记
    ''' </summary>
    Public Shared Function BuildColoredTag(节点 As Object, 颜色 As Color) As String
        Dim li As New List(Of String)
        ' With an empty colour the result is only the node text, with no tags around it.
        If Not 颜色.IsEmpty Then
            li.Add($"<标签_多行文本_颜色 颜色=""{颜色.R},{颜色.G},{颜色.B}"">")
        End If
        li.Add(节点)
        If Not 颜色.IsEmpty Then
            li.Add("颜色>")
        End If
        Return Join(li.ToArray, "")
    End Function

    ''' <summary>
    ''' 读变量
    ''' </summary>
    ''' <param name="名称"></param>
    Public Function FindVariable(名称 As String) As 变量
        ' The lookup goes straight to 变量集 by key, so an unknown name behaves however that
        ' collection's indexer does.
        Return 变量集(名称)
    End Function

    ''' <summary>
    ''' 获取一个链接的区域集合，有多行返回多个对象
    ''' </summary>
    Public Function GetLinkRegions(名称 As String) As Drawing.Rectangle()
        Try
            With Me.DSL
                For Each 编辑 In .LinkEditorList
                    ' The first link editor whose Name equals the name wins. Nothing is
                    ' returned both when no link matches and when any exception occurs, so callers
                    ' cannot tell the two apart.
                    If 编辑.Name = 名称 Then
                        Return 编辑.位置.ToArray()
                    End If
                Next
            End With
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
End Namespace
