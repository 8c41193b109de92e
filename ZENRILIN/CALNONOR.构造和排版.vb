' Sets up a text control that collects marked pieces of its edit text into a variable collection
' and rewrites link markers in that text. The constructor assigns every default first, then runs
' component initialisation, then starts a worker thread. RenderText scans _editTarget between two
' delimiter pairs and adds each piece it finds as a variable. FormatLinkText rewrites each piece
' found with the second pair into a formatted form and writes the result back to _editTarget.
' HasLinkTarget then checks names against the same variable collection.
Imports System.ComponentModel
Imports System.Drawing.Text
Imports System.Threading

Namespace ZENRILIN
Partial Friend Class CALNONOR
    Inherits UserControl

#Region "属性"
    ''' <summary>
    ''' Declared WithEvents, so handlers in this class can subscribe to the collection's events. The
    ''' constructor assigns it a fresh collection through VariablesSetter.
    ''' </summary>
    Public WithEvents 变量集 As 变量集合

#End Region

    ''' <summary>
    ''' Field defaults are assigned before InitializeComponent runs, so any values that step sets
    ''' are not overwritten by these defaults.
    ''' </summary>
    Public Sub New()
        BindingObjectSetter.Invoke(Me, New 变量绑定类(Me), BindingObjectSetter.SetBinding)
        _isDirty = False
        _decimalPlaces = 2
        _bottomY = 0
        _cachedImage = Nothing
        _textOpacity = 1.0F
        _borderColor = ColorMaker.Invoke(0, 51, 153, ColorMaker.FromArgb)
        StringSetter.Invoke(Me, "", StringSetter.SetLinkText)
        FlagSetter.Invoke(Me, False, FlagSetter.SetIsDrawing)
        _links = New List(Of CT图形图像.彩色文字图像.链接)()
        _isHovering = False
        RendererSetter.Invoke(Me, New CT图形图像.彩色文字图像(), RendererSetter.SetRenderer)
        _baseOffset = 2
        _hasCustomColor = False
        _linkColor = LinkColorProvider.Invoke(LinkColorProvider.Blue)
        _hoverColor2 = LinkColorProvider.Invoke(LinkColorProvider.Blue)
        _hoverColor = ColorMaker.Invoke(0, 102, 204, ColorMaker.FromArgb)
        _underlineColor = ColorMaker.Invoke(0, 102, 204, ColorMaker.FromArgb)
        _activeColor = ColorMaker.Invoke(51, 153, 255, ColorMaker.FromArgb)
        _textRenderingHint = TextRenderingHint.ClearTypeGridFit
        _isAutoSize = False
        _isUnderlined = True
        _isActivated = True
        _image = Nothing
        _textOffset = New Point(0, 5)
        _underlineStyle = UnderlineStyleReader.Invoke(ControlFontReader.Invoke(Me, ControlFontReader.GetFont), UnderlineStyleReader.FromFont)
        _activeLink = Nothing
        _cachedBounds = Nothing
        _cachedText = Nothing
        _autoSize = False
        ' A point of (-1, -1) lies outside the client area, so it stands for "no mouse position
        ' recorded yet".
        _lastMouseLocation = New Point(-1, -1)
        _hasPendingLinks = False
        _allowLinks = True
        _backBuffer = Nothing
        _hoverTimer = New Stopwatch()
        _activeHoverInfo = Nothing
        _isInitialized = False
        _hitTestCache = Nothing
        _isReadOnly = False
        _alignment = 0
        _baseOffset2 = 0
        _autoWrap = False
        _isBorderVisible = False
        CropMarginSetter.Invoke(Me, New 图形图像.切割边距(), CropMarginSetter.SetMargin)
        InnerPaddingSetter.Invoke(Me, New 内部边距(), InnerPaddingSetter.SetInnerPadding)
        _lineHeightScale = 1.0F
        VariablesSetter.Invoke(Me, New 变量集合(), VariablesSetter.SetVariables)
        _linkEdits = New List(Of CT图形图像.彩色文字图像.链接编辑)()
        _cachedText2 = Nothing
        _cachedFont = Nothing
        _editTarget = ""
        _displayText = ""
        _updateMode = 更新方式.手动
        _isLayoutPending = False
        _accessibleText = ""
        StartupCalls.Invoke(Me, StartupCalls.InitializeComponent)
        ' Each instance starts its own thread running RaiseDelayedHover. It is marked as a
        ' background thread before it starts, so it does not keep the process alive once the
        ' foreground threads end.
        Dim worker As New Thread(New ThreadStart(AddressOf RaiseDelayedHover))
        FlagSetter.Invoke(worker, True, FlagSetter.SetIsBackground)
        StartupCalls.Invoke(worker, StartupCalls.StartThread)
    End Sub

#Region "文字排版"

    ''' <summary>
    ''' Clears _isInitialized for the whole scan. It is set back to True only after both delimiter
    ''' passes have added their pieces, so a reader of the flag never sees a half-filled variable
    ''' set.
    ''' </summary>
    Private Sub RenderText()
        _isInitialized = False
        Dim parts As String() = MarkedPieceFinder.Invoke(DirectCast(_editTarget, String), SlotHolder107.Invoke(12054, SlotHolder107.Table), SlotHolder107.Invoke(12062, SlotHolder107.Table), "", False, MarkedPieceFinder.Between)
        ' If the first delimiter pair yields no pieces, there is nothing to add from it. The link
        ' pass still runs.
        If parts Is Nothing Then parts = New String() {}
        For Each item As String In parts
            StringSetter.Invoke(VariablesGetter.Invoke(Me, VariablesGetter.GetVariables), item, StringSetter.AddVariable)
        Next
        ' The second pair is the same one FormatLinkText searches, so link pieces are also stored
        ' as variables that HasLinkTarget can find.
        parts = MarkedPieceFinder.Invoke(DirectCast(_editTarget, String), SlotHolder107.Invoke(12070, SlotHolder107.Table), SlotHolder107.Invoke(12078, SlotHolder107.Table), "", False, MarkedPieceFinder.Between)
        If parts Is Nothing Then parts = New String() {}
        For Each linkItem As String In parts
            StringSetter.Invoke(VariablesGetter.Invoke(Me, VariablesGetter.GetVariables), linkItem, StringSetter.AddVariable)
        Next
        _isInitialized = True
    End Sub

    ''' <summary>
    ''' Leaves _editTarget untouched when the link delimiters yield null or no pieces.
    ''' </summary>
    Private Sub FormatLinkText()
        Dim parts As String() = MarkedPieceFinder.Invoke(DirectCast(_editTarget, String), SlotHolder107.Invoke(12070, SlotHolder107.Table), SlotHolder107.Invoke(12078, SlotHolder107.Table), "", False, MarkedPieceFinder.Between)
        If parts Is Nothing Then Return
        If parts.Length = 0 Then Return
        ' Replacements build up in this local copy. Each later piece is searched in text already
        ' changed by the earlier ones.
        Dim result As String = DirectCast(_editTarget, String)
        For Each item As String In parts
            ' The marker text joined with the piece is replaced by a format that receives the
            ' piece twice.
            result = TextReplacer.Invoke(result, StringConcatenator.Invoke(SlotHolder107.Invoke(12086, SlotHolder107.Table), item, StringConcatenator.Concat), StringFormatter.Invoke(SlotHolder107.Invoke(12104, SlotHolder107.Table), item, item, StringFormatter.Format), True, TextReplacer.Replace)
        Next
        ' Writes the text back only after all pieces are processed.
        _editTarget = result
    End Sub

    ''' <summary>
    ''' Returns True only when the variable collection holds an entry found by this name, for
    ''' example one that RenderText added.
    ''' </summary>
    Private Function HasLinkTarget(linkText As String) As Boolean
        Return VariableFinder.Invoke(VariablesGetter.Invoke(Me, VariablesGetter.GetVariables), linkText, VariableFinder.ByName) IsNot Nothing
    End Function

#End Region

End Class
End Namespace
