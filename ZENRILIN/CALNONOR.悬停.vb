' Tracks which drawn item is under the mouse and raises enter, leave and delayed-hover events for
' it. UpdateHoverState hit-tests a point with FindLinkAt2, keeps the current hit in _backBuffer,
' and on a change builds a hover record in _activeHoverInfo and restarts _hoverTimer.
' RaiseDelayedHover polls that stopwatch from a loop and marshals RaiseHovers onto the control's
' thread once 800 ms have passed. Leaving an item clears both fields and stops the stopwatch,
' which ends the delayed-hover calls.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Namespace ZENRILIN
Partial Friend Class CALNONOR
    Inherits System.Windows.Forms.UserControl

    Private _hoverTimer As Stopwatch
    Private _activeHoverInfo As CALNONOR.悬停信息

    ''' <summary>
    ''' Exceptions are swallowed, so a failure part way through leaves whatever state was already
    ''' set.
    ''' </summary>
    Private Sub UpdateHoverState(ByVal 坐标 As Point)
        Try
            Dim 信息 As Object = FindLinkAt2(坐标)
            ' Leaving an item requires a previous hit and no current one. If both are Nothing, the
            ' Else branch runs and does nothing.
            If _backBuffer IsNot Nothing AndAlso 信息 Is Nothing Then
                _backBuffer = Nothing
                _activeHoverInfo = Nothing
                _hoverTimer.Stop()
                RaiseEvent 已从对象上移出鼠标(Me)
                Me.Parent.Invalidate()
            Else
                Dim 已改变 As Boolean = False
                If _backBuffer Is Nothing AndAlso 信息 IsNot Nothing Then
                    _backBuffer = 信息
                    已改变 = True
                End If
                If _backBuffer IsNot Nothing AndAlso 信息 IsNot Nothing Then
                    ' A different item under the mouse counts as a change only when Equals says
                    ' so. Moving within one item raises no new enter event and keeps the delay
                    ' running.
                    If Not _backBuffer.Equals(信息) Then
                        _backBuffer = 信息
                        已改变 = True
                    End If
                End If
                If 已改变 Then
                    Dim 组件信息 As New CALNONOR.悬停信息
                    With 组件信息
                        If TypeOf 信息 Is CT图形图像.彩色文字图像.链接 Then
                            ' The stored bounds are always the first region, even if the point
                            ' fell in a later one. FindLinkAt2 only returns an item after matching
                            ' one of its regions, so index 0 exists.
                            ._bounds = CType(信息, CT图形图像.彩色文字图像.链接).Regions(0)
                            ._text = CType(信息, CT图形图像.彩色文字图像.链接).Caption
                        ElseIf TypeOf 信息 Is CT图形图像.彩色文字图像.链接编辑 Then
                            ._bounds = CType(信息, CT图形图像.彩色文字图像.链接编辑).位置(0)
                            ._text = ""
                        ElseIf TypeOf 信息 Is CT图形图像.彩色文字图像.图像信息 Then
                            ._bounds = CType(信息, CT图形图像.彩色文字图像.图像信息).Region
                            ._text = CType(信息, CT图形图像.彩色文字图像.图像信息).Path
                        ElseIf TypeOf 信息 Is CT图形图像.彩色文字图像.图像链接 Then
                            ._bounds = CType(信息, CT图形图像.彩色文字图像.图像链接).Area
                            ._text = CType(信息, CT图形图像.彩色文字图像.图像链接).Title
                        ElseIf TypeOf 信息 Is CT图形图像.彩色文字图像.数值调整 Then
                            ._bounds = CType(信息, CT图形图像.彩色文字图像.数值调整).Bounds(0)
                            ._text = CType(信息, CT图形图像.彩色文字图像.数值调整).Label
                        End If
                        ._location = 坐标
                        ._tag = 信息
                        ._isVisible = False
                    End With
                    _activeHoverInfo = 组件信息
                    ' Restarting here measures the 800 ms delay from entering this item, not from
                    ' the previous one.
                    _hoverTimer.Reset()
                    _hoverTimer.Start()
                    RaiseEvent 鼠标移入对象(Me, 组件信息)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Blocks its caller in a loop until disposal. It uses Invoke because RaiseHovers must run on
    ''' the control's thread.
    ''' </summary>
    Private Sub RaiseDelayedHover()
        Do While Not Me.IsDisposed
            Threading.Thread.Sleep(100)
            If Me.IsHandleCreated Then
                Try
                    ' The stopwatch is not reset after firing. Each later 100 ms poll invokes
                    ' RaiseHovers again while a hover record is set.
                    If _hoverTimer.ElapsedMilliseconds >= 800 Then
                        ' The field is read once, so the null check and the Invoke use the same
                        ' record even if UpdateHoverState clears it meanwhile.
                        Dim 当前信息 As CALNONOR.悬停信息 = _activeHoverInfo
                        If 当前信息 IsNot Nothing Then
                            Me.Invoke(New CALNONOR.RaiseEvent_Hovers(AddressOf RaiseHovers), New Object() {当前信息})
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Search order sets priority when items overlap: links, then link editors, images, image
    ''' links, and value adjusters. The first match is returned.
    ''' </summary>
    Private Function FindLinkAt2(ByVal 坐标 As Point) As Object
        Try
            For Each i As CT图形图像.彩色文字图像.链接 In Links
                For Each ii As Rectangle In i.Regions
                    If ii.Contains(坐标) Then
                        Return i
                    End If
                Next
            Next
            For Each i As CT图形图像.彩色文字图像.链接编辑 In DSL.LinkEditorList
                For Each ii As Rectangle In i.位置
                    If ii.Contains(坐标) Then
                        Return i
                    End If
                Next
            Next
            For Each i As CT图形图像.彩色文字图像.图像信息 In DSL.图像列表
                If i.Region.Contains(坐标) Then
                    Return i
                End If
            Next
            For Each i As CT图形图像.彩色文字图像.图像链接 In ImageLinks
                If i.Area.Contains(坐标) Then
                    Return i
                End If
            Next
            For Each i As CT图形图像.彩色文字图像.数值调整 In DSL.ChValueList
                For Each ii As Rectangle In i.Bounds
                    If ii.Contains(坐标) Then
                        Return i
                    End If
                Next
            Next
            Return Nothing
        Catch ex As Exception
            ' Any failure counts as no hit, which UpdateHoverState treats as leaving.
            Return Nothing
        End Try
    End Function

End Class
End Namespace
