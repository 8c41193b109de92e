' Holds the link display settings of a user control, keeping some in its own fields and forwarding
' others to the DSL object. Most setters store the value and then call HandleLinkClick with the
' point (-1, -1), which lies outside the client area, so one shared path reacts to every setting
' change. Setting Text resets the variable set and block list, re-renders, and pushes the new code
' text to DSL. The update mode switches Bindings between suspended and resumed updates. When the
' variable sets change, the links are rebuilt and the display text that GetRawText reads is
' regenerated.
Imports System.ComponentModel
Imports System.Drawing.Design
Namespace ZENRILIN
Partial Friend Class CALNONOR
    Inherits UserControl
#Region "  属性  "
    <DefaultValue(True)>
    Public Property AllowLinks As Boolean
        Get
            Return _allowLinks
        End Get
        Set(value As Boolean)
            _allowLinks = value
        End Set
    End Property
    <DefaultValue(2)>
    Public Property TextAlignment As Integer
        Get
            Return DSL.字符行距
        End Get
        Set(value As Integer)
            DSL.字符行距 = value
            ' After the value is stored, HandleLinkClick runs with a point that cannot be over any
            ' link, so layout follows the new value.
            HandleLinkClick(New Point(-1, -1))
        End Set
    End Property
    <Browsable(False)>
    Public ReadOnly Property ImageLinks As List(Of CT图形图像.彩色文字图像.图像链接)
        Get
            Return DSL.LinkImgList
        End Get
    End Property
    <Browsable(False)>
    Public ReadOnly Property Links As List(Of CT图形图像.彩色文字图像.链接)
        Get
            Return _links
        End Get
    End Property
    Public Function GetRawText() As String
        Try
            ' Works on _accessibleText, which LoadImageLinks rebuilds. If extraction throws for
            ' any reason, callers get an empty string instead of the exception.
            Return DSL.提取显示文本(CStr(_accessibleText))
        Catch ex As Exception
            Return ""
        End Try
    End Function
    <DefaultValue(False)>
    Public Property [ReadOnly] As Boolean
        Get
            Return DSL.只读
        End Get
        Set(value As Boolean)
            DSL.只读 = value
            HandleLinkClick(New Point(-1, -1))
        End Set
    End Property
    <DefaultValue(False)>
    Public Property AutoSize2 As Boolean
        Get
            Return _autoSize
        End Get
        Set(value As Boolean)
            _autoSize = value
            ' Only repaints here and skips the HandleLinkClick path that the other setters use.
            Invalidate()
        End Set
    End Property
    <DefaultValue(CT图形图像.彩色文字图像._下划线.始终隐藏)>
    Public Property UnderlineStyle As CT图形图像.彩色文字图像._下划线
        Get
            Return _underlineStyle
        End Get
        Set(value As CT图形图像.彩色文字图像._下划线)
            _underlineStyle = value
            HandleLinkClick(New Point(-1, -1))
        End Set
    End Property
    Public Function GetMouseLocation() As Point
        Return _textOffset
    End Function
    Public Sub SetMouseLocation(value As Point)
        _textOffset = value
        HandleLinkClick(New Point(-1, -1))
    End Sub
    <DefaultValue(2)>
    Public Property Spacing As Integer
        Get
            Return _baseOffset
        End Get
        Set(value As Integer)
            _baseOffset = value
            HandleLinkClick(New Point(-1, -1))
        End Set
    End Property
    <DefaultValue(False)>
    Public Property Selectable As Boolean
        Get
            Return _hasCustomColor
        End Get
        Set(value As Boolean)
            _hasCustomColor = value
            HandleLinkClick(New Point(-1, -1))
        End Set
    End Property
    <DefaultValue(GetType(Color), "Black")>
    Public Property LinkColor As Color
        Get
            Return _linkColor
        End Get
        Set(value As Color)
            _linkColor = value
            HandleLinkClick(New Point(-1, -1))
        End Set
    End Property
    <DefaultValue(GetType(Color), "0,102,204")>
    Public Property HoverColor As Color
        Get
            Return _hoverColor
        End Get
        Set(value As Color)
            _hoverColor = value
            HandleLinkClick(New Point(-1, -1))
        End Set
    End Property
    <DefaultValue(GetType(Color), "51,153,255")>
    Public Property ActiveColor As Color
        Get
            Return _activeColor
        End Get
        Set(value As Color)
            ' Only stores the colour and does not call HandleLinkClick, so nothing is redrawn
            ' until something else triggers it.
            _activeColor = value
        End Set
    End Property
    <DefaultValue(GetType(Color), "0,102,204")>
    Public Property BorderColor As Color
        Get
            Return _underlineColor
        End Get
        Set(value As Color)
            _underlineColor = value
            HandleLinkClick(New Point(-1, -1))
        End Set
    End Property
    <DefaultValue(True)>
    Public Property ShowBorder As Boolean
        Get
            Return _isActivated
        End Get
        Set(value As Boolean)
            _isActivated = value
            HandleLinkClick(New Point(-1, -1))
        End Set
    End Property
    <DefaultValue(False)>
    Public Property Transparent As Boolean
        Get
            Return _isAutoSize
        End Get
        Set(value As Boolean)
            _isAutoSize = value
            ' Turning this off drops the cached image. Turning it on keeps whatever image is
            ' already held.
            If Not _isAutoSize Then _image = Nothing
            HandleLinkClick(New Point(-1, -1))
        End Set
    End Property
    Public Function GetUpdateMode() As 更新方式
        Return _updateMode
    End Function
    Public Sub SetUpdateMode(value As 更新方式)
        ' Equality is checked before the assignment, so Bindings is touched only on a real change
        ' at run time. For example, setting 自动 twice calls SuspendUpdates once, and never in the
        ' designer.
        Dim unchanged As Boolean = _updateMode = value
        _updateMode = value
        If unchanged Then Return
        If DesignMode Then Return
        Select Case _updateMode
            Case 更新方式.自动
                Bindings.SuspendUpdates()
            Case 更新方式.手动
                Bindings.ResumeUpdates()
        End Select
    End Sub
    Public Sub RedrawLinks()
        ' Does nothing in 自动 mode. Otherwise it repaints synchronously first and then calls
        ' Bindings.手动.
        If GetUpdateMode() = 更新方式.自动 Then Return
        Refresh()
        Bindings.手动()
    End Sub
#End Region
#Region "  事件  "
    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <Editor(GetType(多行文本), GetType(UITypeEditor))>
    Public Overrides Property Text As String
        Get
            Return CStr(_displayText)
        End Get
        Set(value As String)
            ' The old text is captured before _editTarget is overwritten, so the 文本更改 event can
            ' report both values.
            Dim oldText As String = CStr(_editTarget)
            Dim changed As Boolean = CStr(_editTarget) <> value
            ' Nothing is stored as "". VB compares Nothing and "" as equal, so setting Nothing
            ' over an empty text leaves changed False.
            If value IsNot Nothing Then
                _editTarget = value
            Else
                _editTarget = ""
            End If
            _displayText = _editTarget
            _editTarget = "" & _editTarget
            变量集.Clear()
            If Not _isReadOnly Then
                变量集.Clear()
            End If
            DSL.块列表.Clear()
            RenderText()
            Refresh()
            ' DSL.代码文本 and the pending-links flag change only when the text really differs.
            ' Rendering and the HandleLinkClick pass above run on every set.
            If changed Then
                _hasPendingLinks = True
                DSL.代码文本 = CStr(_editTarget)
            End If
            HandleLinkClick(New Point(-1, -1))
            ' Raised on every assignment, including one where the text did not change.
            RaiseEvent 文本更改(Me, oldText, _editTarget)
        End Set
    End Property

    Private Sub LoadImageLinks() Handles 变量集.ValueChanged, _缓存绑定对象.ValueChanged
        _links.Clear()
        ' Every variable name is registered in _ignoredPropertyNames before Bindings.加载 runs, so
        ' the load already sees the full set. _accessibleText is rebuilt only after the load.
        For Each g As 变量 In 变量集
            Bindings._ignoredPropertyNames.Add(CStr(g.NameValue))
        Next
        Bindings.加载()
        _accessibleText = BuildDisplayText()
    End Sub
#End Region
End Class
End Namespace
