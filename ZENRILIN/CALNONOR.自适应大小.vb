' Keeps the control's size and painting in step with its text and settings. Text changes,
' rendering-hint changes and enabled changes all reach HandleLinkClick with the point (-1,-1),
' which passes that point to the renderer and then repaints. ApplyLayout sizes the control from
' its measured display text and pins the minimum and maximum size to the result. The AutoSize
' setter releases that pin when it is switched off.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Namespace ZENRILIN
Friend Partial Class CALNONOR
    Inherits UserControl

#Region "标签文本"
    ''' <summary>
    ''' Returns early before the handle exists or while the control has focus. Otherwise a repaint
    ''' happens only when the text differs from the cached _accessibleText, so repeated calls with
    ''' the same text cost just one comparison.
    ''' </summary>
    Private Sub RefreshLinkText()
        If Not ControlStateChecker.Invoke(Me, ControlStateChecker.IsHandleCreated) Then
            Return
        End If
        If ControlFocusChecker.Invoke(Me, ControlFocusChecker.Focused) Then
            Return
        End If
        Dim newText As String = TextProvider.Invoke(Me, TextProvider.ControlText)
        If newText <> DirectCast(_accessibleText, String) Then
            _accessibleText = newText
            LinkClickHandler.Invoke(Me, New Point(-1, -1), LinkClickHandler.HandleLinkClick)
        End If
    End Sub
#End Region

#Region "自适应大小"
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <DefaultValue(False)>
    Public Overrides Property AutoSize() As Boolean
        Get
            ' The value is stored in _isLayoutPending, the same flag ApplyLayout checks before
            ' fitting the control to its text.
            Return _isLayoutPending
        End Get
        Set(value As Boolean)
            _isLayoutPending = value
            ' Switching it off resets the minimum and maximum size to (0,0), which removes the
            ' size lock that ApplyLayout sets.
            If Not _isLayoutPending Then
                ControlSizeSetter.Invoke(Me, New Size(0, 0), ControlSizeSetter.SetMaximumSize)
                ControlSizeSetter.Invoke(Me, New Size(0, 0), ControlSizeSetter.SetMinimumSize)
            End If
            ControlInvalidator.Invoke(Me, ControlInvalidator.Invalidate)
        End Set
    End Property
#End Region

#Region "字体抗锯齿"
    <DefaultValue(TextRenderingHint.SystemDefault)>
    Public Property TextRendering() As TextRenderingHint
        Get
            Return _textRenderingHint
        End Get
        Set(value As TextRenderingHint)
            _textRenderingHint = value
            ' A new hint goes through the same repaint path as a text change, so the control is
            ' redrawn with it.
            LinkClickHandler.Invoke(Me, New Point(-1, -1), LinkClickHandler.HandleLinkClick)
        End Set
    End Property
#End Region

#Region "可用状态改变"
    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        LinkClickHandler.Invoke(Me, New Point(-1, -1), LinkClickHandler.HandleLinkClick)
        MyBase.OnEnabledChanged(e)
    End Sub
#End Region

    ''' <summary>
    ''' Exceptions in any step are caught and dropped. As a result, _isBorderVisible is True only
    ''' while layout runs and is reset to False on every exit.
    ''' </summary>
    Private Sub ApplyLayout()
        Try
            _isBorderVisible = True
            If _isLayoutPending Then
                ' The limits are cleared first so that the new size is not clamped by the lock
                ' from an earlier pass.
                ControlSizeSetter.Invoke(Me, New Size(0, 0), ControlSizeSetter.SetMaximumSize)
                ControlSizeSetter.Invoke(Me, New Size(0, 0), ControlSizeSetter.SetMinimumSize)
                If _accessibleText IsNot Nothing AndAlso TextLengthReader.Invoke(_accessibleText, TextLengthReader.TextLength) <> 0 Then
                    ' The size is the measured display text plus a fixed (4,2), plus _textOffset,
                    ' plus the top and bottom inner padding. For example, text of 50x13 with
                    ' offset (3,1) and padding 2+2 gives 57x20.
                    Dim textSize As Size = SizeCalculator.Invoke(SizeCalculator.Invoke(SizeCalculator.Invoke(TextMeasurer.Invoke(TextProvider.Invoke(RendererGetter.Invoke(Me, RendererGetter.GetRenderer), TextProvider.DisplayText), ControlFontReader.Invoke(Me, ControlFontReader.GetFont), Integer.MaxValue, TextMeasurer.MeasureTextSize), New Size(4, 2), SizeCalculator.Add), New Size(PointCoordinateReader.Invoke(_textOffset, PointCoordinateReader.X), PointCoordinateReader.Invoke(_textOffset, PointCoordinateReader.Y)), SizeCalculator.Add), New Size(0, InnerPaddingHeightReader.Invoke(Me, InnerPaddingHeightReader.TopPlusBottom)), SizeCalculator.Add)
                    ControlSizeSetter.Invoke(Me, textSize, ControlSizeSetter.SetSize)
                Else
                    ' Missing or empty text falls back to a fixed 20x19.
                    ControlSizeSetter.Invoke(Me, New Size(20, 19), ControlSizeSetter.SetSize)
                End If
                ' Setting both maximum and minimum to the current size holds the control at that
                ' size until the limits are cleared again.
                ControlSizeSetter.Invoke(Me, ControlSizeProvider.Invoke(Me, ControlSizeProvider.GetSize), ControlSizeSetter.SetMaximumSize)
                ControlSizeSetter.Invoke(Me, ControlSizeProvider.Invoke(Me, ControlSizeProvider.GetSize), ControlSizeSetter.SetMinimumSize)
            End If
            If _autoSize Then
                ControlSizeSetter.Invoke(Me, New Size(0, 0), ControlSizeSetter.SetMaximumSize)
                ControlSizeSetter.Invoke(Me, New Size(0, 0), ControlSizeSetter.SetMinimumSize)
                ' A zero _bottomY counts as 1. For example, _bottomY 0 with padding 4 and
                ' _baseOffset2 2 gives a height of 7.
                ControlHeightSetter.Invoke(Me, If(_bottomY = 0, 1, _bottomY) + InnerPaddingHeightReader.Invoke(Me, InnerPaddingHeightReader.TopPlusBottom) + _baseOffset2, ControlHeightSetter.SetHeight)
            End If
        Catch ex As Exception
        End Try
        _isBorderVisible = False
    End Sub

#Region "鼠标离开"
    Private Sub HandleLinkClick(point As Point) '移开鼠标 需要 全局 本地坐标 用鼠标参数
        Dim linkState As Boolean
        Dim expectedState As Boolean = True
        If Not ControlStateChecker.Invoke(Me, ControlStateChecker.IsHandleCreated) Then
            Return
        End If
        ' The point is stored on the renderer before the repaint so that painting can use it.
        ' Every caller here passes (-1,-1), which lies outside the client area.
        RendererGetter.Invoke(Me, RendererGetter.GetRenderer).链接传入坐标 = point
        linkState = _isAutoSize
        ' When _isAutoSize is set, the control goes through ControlRefresher; otherwise it is only
        ' invalidated.
        If linkState Then
            If linkState = expectedState Then
                ControlRefresher.Invoke(Me, ControlRefresher.Refresh)
            End If
        Else
            ControlInvalidator.Invoke(Me, ControlInvalidator.Invalidate)
        End If
    End Sub
#End Region

End Class
End Namespace
