Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Namespace ZENRILIN
Friend Partial Class CALNONOR
    Inherits UserControl

#Region "标签文本"
    Private Sub RefreshLinkText()
        If Not ControlStateChecker.KMPqk3wUM(Me, ControlStateChecker.Fallback) Then
            Return
        End If
        If ControlFocusChecker.KMPqk3wUM(Me, ControlFocusChecker.Slot02) Then
            Return
        End If
        Dim newText As String = TextProvider.KMPqk3wUM(Me, TextProvider.RseschB9Ef)
        ' The layout call only runs when the text actually differs from the stored value.
        If newText <> DirectCast(_accessibleText, String) Then
            _accessibleText = newText
            ControlLocationSetter.KMPqk3wUM(Me, New Point(-1, -1), ControlLocationSetter.Instance06)
        End If
    End Sub
#End Region

#Region "自适应大小"
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <DefaultValue(False)>
    Public Overrides Property AutoSize() As Boolean
        Get
            ' AutoSize is backed by _isLayoutPending, the field ApplyLayout checks for sizing to
            ' the text.
            Return _isLayoutPending
        End Get
        Set(value As Boolean)
            _isLayoutPending = value
            ' Turning AutoSize off clears both size values.
            If Not _isLayoutPending Then
                ControlSizeSetter.KMPqk3wUM(Me, New Size(0, 0), ControlSizeSetter.Backup)
                ControlSizeSetter.KMPqk3wUM(Me, New Size(0, 0), ControlSizeSetter.Shadow)
            End If
            ControlInvalidator.KMPqk3wUM(Me, ControlInvalidator.Main)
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
            ControlLocationSetter.KMPqk3wUM(Me, New Point(-1, -1), ControlLocationSetter.Instance06)
        End Set
    End Property
#End Region

#Region "可用状态改变"
    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        ControlLocationSetter.KMPqk3wUM(Me, New Point(-1, -1), ControlLocationSetter.Instance06)
        MyBase.OnEnabledChanged(e)
    End Sub
#End Region

    Private Sub ApplyLayout()
        Try
            ' _isBorderVisible is True only while layout runs.
            _isBorderVisible = True
            If _isLayoutPending Then
                ' Both size values are cleared to 0,0 before the pending size is set, then set
                ' from the resulting size afterwards; keep this order.
                ControlSizeSetter.KMPqk3wUM(Me, New Size(0, 0), ControlSizeSetter.Backup)
                ControlSizeSetter.KMPqk3wUM(Me, New Size(0, 0), ControlSizeSetter.Shadow)
                If _accessibleText IsNot Nothing AndAlso ObjectEqualityHelper.KMPqk3wUM(_accessibleText, ObjectEqualityHelper.Slot01) <> 0 Then
                    ' The measured text is combined with a fixed 4x2 size, the two _textOffset
                    ' components and a height from the control, in that order; Integer.MaxValue is
                    ' passed with the width as the other bound.
                    Dim textSize As Size = SizeCalculator.KMPqk3wUM(SizeCalculator.KMPqk3wUM(SizeCalculator.KMPqk3wUM(TextMeasurer.KMPqk3wUM(TextProvider.KMPqk3wUM(LinkInfoProvider.KMPqk3wUM(Me, LinkInfoProvider.Primary), TextProvider.Slot06), ControlWidthProvider.KMPqk3wUM(Me, ControlWidthProvider.Slot01), Integer.MaxValue, TextMeasurer.Default), New Size(4, 2), SizeCalculator.XokBeum3Lo), New Size(SizeMath.KMPqk3wUM(_textOffset, SizeMath.SharedInstance01), SizeMath.KMPqk3wUM(_textOffset, SizeMath.SharedInstance02)), SizeCalculator.XokBeum3Lo), New Size(0, ControlHeightProvider.KMPqk3wUM(Me, ControlHeightProvider.cSmdiuAxGr)), SizeCalculator.XokBeum3Lo)
                    ControlSizeSetter.KMPqk3wUM(Me, textSize, ControlSizeSetter.Pending)
                Else
                    ' Text that is missing or fails the check above falls back to a fixed 20x19
                    ' size.
                    ControlSizeSetter.KMPqk3wUM(Me, New Size(20, 19), ControlSizeSetter.Pending)
                End If
                ControlSizeSetter.KMPqk3wUM(Me, ControlSizeProvider.KMPqk3wUM(Me, ControlSizeProvider.Primary), ControlSizeSetter.Backup)
                ControlSizeSetter.KMPqk3wUM(Me, ControlSizeProvider.KMPqk3wUM(Me, ControlSizeProvider.Primary), ControlSizeSetter.Shadow)
            End If
            If _autoSize Then
                ControlSizeSetter.KMPqk3wUM(Me, New Size(0, 0), ControlSizeSetter.Backup)
                ControlSizeSetter.KMPqk3wUM(Me, New Size(0, 0), ControlSizeSetter.Shadow)
                ' A _bottomY of 0 counts as 1. Example: _bottomY 0, height 10, _baseOffset2 2
                ' gives 13.
                ControlPaddingSetter.KMPqk3wUM(Me, If(_bottomY = 0, 1, _bottomY) + ControlHeightProvider.KMPqk3wUM(Me, ControlHeightProvider.fA9d7rE0wO) + _baseOffset2, ControlPaddingSetter.Instance01)
            End If
        Catch ex As Exception
        End Try
        ' Every exception in the block is caught, so the flag is always reset here.
        _isBorderVisible = False
    End Sub

#Region "鼠标离开"
    Private Sub HandleLinkClick(point As Point) '移开鼠标 需要 全局 本地坐标 用鼠标参数
        Dim linkState As Boolean
        Dim expectedState As Boolean = True
        If Not ControlStateChecker.KMPqk3wUM(Me, ControlStateChecker.Fallback) Then
            Return
        End If
        ' The position is stored before either the refresh or the invalidate call runs, so both
        ' paths see it.
        LinkInfoProvider.KMPqk3wUM(Me, LinkInfoProvider.Primary).链接传入坐标 = point
        linkState = _isAutoSize
        If linkState Then
            If linkState = expectedState Then
                ControlRefresher.KMPqk3wUM(Me, ControlRefresher.b3OdsfeBqw)
            End If
        Else
            ControlInvalidator.KMPqk3wUM(Me, ControlInvalidator.Cached)
        End If
    End Sub
#End Region

End Class
End Namespace
