Imports System.ComponentModel
Imports System.Drawing.Text
Imports System.Threading

Namespace ZENRILIN
Partial Friend Class CALNONOR
    Inherits UserControl

#Region "属性"
    Public WithEvents 变量集 As 变量集合

#End Region

    Public Sub New()
        TooltipHost.KMPqk3wUM(Me, New 变量绑定类(Me), TooltipHost.Primary)
        _isDirty = False
        _decimalPlaces = 2
        _bottomY = 0
        _cachedImage = Nothing
        _textOpacity = 1.0F
        _borderColor = SelfInstanceHolder024.KMPqk3wUM(0, 51, 153, SelfInstanceHolder024.Instance01)
        InstanceHolder36.KMPqk3wUM(Me, "", InstanceHolder36.Instance16)
        SingletonHolder0392.KMPqk3wUM(Me, False, SingletonHolder0392.Slot05)
        _links = New List(Of CT图形图像.彩色文字图像.链接)()
        _isHovering = False
        InstanceHolder433.KMPqk3wUM(Me, New CT图形图像.彩色文字图像(), InstanceHolder433.Instance01)
        _baseOffset = 2
        _hasCustomColor = False
        _linkColor = cOgh8RnrJ6ByamAMC3M.KMPqk3wUM(cOgh8RnrJ6ByamAMC3M.Primary)
        _hoverColor2 = cOgh8RnrJ6ByamAMC3M.KMPqk3wUM(cOgh8RnrJ6ByamAMC3M.Primary)
        _hoverColor = SelfInstanceHolder024.KMPqk3wUM(0, 102, 204, SelfInstanceHolder024.Instance01)
        _underlineColor = SelfInstanceHolder024.KMPqk3wUM(0, 102, 204, SelfInstanceHolder024.Instance01)
        _activeColor = SelfInstanceHolder024.KMPqk3wUM(51, 153, 255, SelfInstanceHolder024.Instance01)
        _textRenderingHint = TextRenderingHint.ClearTypeGridFit
        _isAutoSize = False
        _isUnderlined = True
        _isActivated = True
        _image = Nothing
        _textOffset = New Point(0, 5)
        _underlineStyle = SlotHolder053.KMPqk3wUM(NoiseFilter.KMPqk3wUM(Me, NoiseFilter.Primary), SlotHolder053.Instance1)
        _activeLink = Nothing
        _cachedBounds = Nothing
        _cachedText = Nothing
        _autoSize = False
        _lastMouseLocation = New Point(-1, -1)
        _hasPendingLinks = False
        _allowLinks = True
        _backBuffer = Nothing
        ' The field is stored As Object, so callers must cast it back to Stopwatch before timing
        ' with it.
        _hoverTimer = New Stopwatch()
        _activeHoverInfo = Nothing
        _isInitialized = False
        _hitTestCache = Nothing
        _isReadOnly = False
        _alignment = 0
        _baseOffset2 = 0
        _autoWrap = False
        _isBorderVisible = False
        InstanceHolder463.KMPqk3wUM(Me, New 图形图像.切割边距(), InstanceHolder463.Instance03)
        SpindleHolder.KMPqk3wUM(Me, New 内部边距(), SpindleHolder.Default)
        _lineHeightScale = 1.0F
        BreadcrumbTrail.KMPqk3wUM(Me, New 变量集合(), BreadcrumbTrail.Primary)
        _linkEdits = New List(Of CT图形图像.彩色文字图像.链接编辑)()
        _cachedText2 = Nothing
        _cachedFont = Nothing
        ' RenderText and FormatLinkText read _editTarget with DirectCast to String, so it must
        ' only ever hold a String or Nothing. Any other type throws InvalidCastException there.
        _editTarget = ""
        _displayText = ""
        _updateMode = 更新方式.手动
        _isLayoutPending = False
        _accessibleText = ""
        SchemaLoader.KMPqk3wUM(Me, SchemaLoader.Extra)
        ' RaiseDelayedHover is given its own thread, so whatever it touches on the control must
        ' not assume it runs on the UI thread.
        Dim worker As New Thread(New ThreadStart(AddressOf RaiseDelayedHover))
        SingletonHolder0392.KMPqk3wUM(worker, True, SingletonHolder0392.Slot06)
        SchemaLoader.KMPqk3wUM(worker, SchemaLoader.Spare)
    End Sub

#Region "文字排版"

    Private Sub RenderText()
        ' The flag is cleared before parsing, so code that checks _isInitialized does not treat
        ' the text as ready while pieces are still being added.
        _isInitialized = False
        Dim parts As String() = FernGlade.KMPqk3wUM(DirectCast(_editTarget, String), SlotHolder107.KMPqk3wUM(12054, SlotHolder107.CIGTaprou), SlotHolder107.KMPqk3wUM(12062, SlotHolder107.CIGTaprou), "", False, FernGlade.Primary)
        ' If the first delimiter pair yields no pieces, there is nothing to add from it. The link
        ' pass still runs.
        If parts Is Nothing Then parts = New String() {}
        For Each item As String In parts
            InstanceHolder36.KMPqk3wUM(InstanceHolder0911.KMPqk3wUM(Me, InstanceHolder0911.Instance01), item, InstanceHolder36.Instance15)
        Next
        ' This second pass uses the same delimiter pair as FormatLinkText. Its pieces go into the
        ' same collection as those from the first pass.
        parts = FernGlade.KMPqk3wUM(DirectCast(_editTarget, String), SlotHolder107.KMPqk3wUM(12070, SlotHolder107.CIGTaprou), SlotHolder107.KMPqk3wUM(12078, SlotHolder107.CIGTaprou), "", False, FernGlade.Primary)
        If parts Is Nothing Then parts = New String() {}
        For Each linkItem As String In parts
            InstanceHolder36.KMPqk3wUM(InstanceHolder0911.KMPqk3wUM(Me, InstanceHolder0911.Instance01), linkItem, InstanceHolder36.Instance15)
        Next
        _isInitialized = True
    End Sub

    Private Sub FormatLinkText()
        Dim parts As String() = FernGlade.KMPqk3wUM(DirectCast(_editTarget, String), SlotHolder107.KMPqk3wUM(12070, SlotHolder107.CIGTaprou), SlotHolder107.KMPqk3wUM(12078, SlotHolder107.CIGTaprou), "", False, FernGlade.Primary)
        If parts Is Nothing Then Return
        If parts.Length = 0 Then Return
        ' The work is done on a local copy that is assigned once at the end, so _editTarget stays
        ' unchanged when the split returns Nothing or no pieces.
        Dim result As String = DirectCast(_editTarget, String)
        For Each item As String In parts
            ' Each piece is replaced on the running result, so later replacements see the text
            ' already changed by earlier ones.
            result = SingletonHolder078.KMPqk3wUM(result, InstanceHolder128.KMPqk3wUM(SlotHolder107.KMPqk3wUM(12086, SlotHolder107.CIGTaprou), item, InstanceHolder128.SharedInstance01), InstanceHolder443.KMPqk3wUM(SlotHolder107.KMPqk3wUM(12104, SlotHolder107.CIGTaprou), item, item, InstanceHolder443.Instance01), True, SingletonHolder078.Slot01)
        Next
        _editTarget = result
    End Sub

    Private Function HasLinkTarget(linkText As String) As Boolean
        ' A link text counts as having a target whenever the lookup returns any object. Nothing is
        ' the only answer that means no target.
        Return SingletonHolder0062.KMPqk3wUM(InstanceHolder0911.KMPqk3wUM(Me, InstanceHolder0911.Instance01), linkText, SingletonHolder0062.Slot01) IsNot Nothing
    End Function

#End Region

End Class
End Namespace
