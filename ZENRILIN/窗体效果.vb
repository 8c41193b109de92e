Imports System.Runtime.InteropServices

Namespace ZENRILIN
    ''' <summary>
    ''' 窗体效果: the form behaviours the Form extensions of 神扩展/神扩展.详细信息与窗体.vb hand on to: dragging and
    ''' resizing with the mouse, click-through, the Windows 7 glass frame, the edge shadow (窗体投影),
    ''' masks (遮罩层) and window animation. Click-through, glass and animation are user32/dwmapi calls
    ''' (Windows-only).
    ''' </summary>
    Friend Module 窗体效果

        Private Const GWL_EXSTYLE As Integer = -20
        Private Const WS_EX_TRANSPARENT As Integer = &H20, WS_EX_LAYERED As Integer = &H80000

        <DllImport("user32.dll")>
        Private Function GetWindowLong(hWnd As IntPtr, nIndex As Integer) As Integer
        End Function
        <DllImport("user32.dll")>
        Private Function SetWindowLong(hWnd As IntPtr, nIndex As Integer, dwNewLong As Integer) As Integer
        End Function
        <DllImport("user32.dll")>
        Private Function AnimateWindow(hWnd As IntPtr, dwTime As Integer, dwFlags As Integer) As Boolean
        End Function
        <DllImport("dwmapi.dll")>
        Private Function DwmExtendFrameIntoClientArea(hWnd As IntPtr, ByRef pMarInset As Padding) As Integer
        End Function

        ''' <summary>
        ''' Plays the window animation (user32 AnimateWindow) over 时长 milliseconds.
        ''' </summary>
        Friend Sub AnimateWnd(句柄 As IntPtr, 时长 As Integer, 动画 As Win32API.User.窗口动画)
            AnimateWindow(句柄, 时长, 动画)
        End Sub

        ''' <summary>
        ''' Pressing the left button on the form, or on any control of it that is not excluded, and
        ''' moving the mouse moves the form.
        ''' </summary>
        Friend Sub 设置鼠标拖动(F As Form, 允许鼠标拖动 As Boolean, Optional 排除控件类型() As Type = Nothing, Optional 排除控件() As Control = Nothing)
            For Each C In 自身及所有子控件(F)
                If 排除控件 IsNot Nothing AndAlso 排除控件.Contains(C) Then Continue For
                If 排除控件类型 IsNot Nothing AndAlso 排除控件类型.Any(Function(T) T.IsInstanceOfType(C)) Then Continue For
                设置拖动窗体(C, 允许鼠标拖动)
            Next
        End Sub

        Private Function 自身及所有子控件(C As Control) As List(Of Control)
            Dim 结果 As New List(Of Control) From {C}
            For Each 子 As Control In C.Controls
                结果.AddRange(自身及所有子控件(子))
            Next
            Return 结果
        End Function

        Private ReadOnly _拖动起点 As New Dictionary(Of Control, Point)

        ''' <summary>
        ''' Dragging this control with the left button moves the form it is on.
        ''' </summary>
        Friend Sub 设置拖动窗体(Ct As Control, 可以拖动 As Boolean)
            RemoveHandler Ct.MouseDown, AddressOf 拖动按下
            RemoveHandler Ct.MouseMove, AddressOf 拖动移动
            If 可以拖动 Then
                AddHandler Ct.MouseDown, AddressOf 拖动按下
                AddHandler Ct.MouseMove, AddressOf 拖动移动
            End If
        End Sub

        Private Sub 拖动按下(sender As Object, e As MouseEventArgs)
            If e.Button = MouseButtons.Left Then _拖动起点(DirectCast(sender, Control)) = Control.MousePosition
        End Sub

        Private Sub 拖动移动(sender As Object, e As MouseEventArgs)
            Dim C = DirectCast(sender, Control), 起点 As Point
            If e.Button <> MouseButtons.Left OrElse Not _拖动起点.TryGetValue(C, 起点) Then Return
            Dim 窗体 = C.FindForm()
            Dim 当前 = Control.MousePosition
            窗体.Location += New Size(当前.X - 起点.X, 当前.Y - 起点.Y)
            _拖动起点(C) = 当前
        End Sub

        Private Const 边缘宽度 As Integer = 6

        ''' <summary>
        ''' Pressing the left button within 6 pixels of the right or bottom edge and dragging resizes the
        ''' form (for forms without a border of their own).
        ''' </summary>
        Friend Sub 设置鼠标调整大小(F As Form, 允许鼠标调整大小 As Boolean)
            RemoveHandler F.MouseMove, AddressOf 调整大小移动
            If 允许鼠标调整大小 Then AddHandler F.MouseMove, AddressOf 调整大小移动
        End Sub

        Private Sub 调整大小移动(sender As Object, e As MouseEventArgs)
            Dim F = DirectCast(sender, Form)
            Dim 右 = e.X >= F.ClientSize.Width - 边缘宽度, 下 = e.Y >= F.ClientSize.Height - 边缘宽度
            F.Cursor = If(右 AndAlso 下, Cursors.SizeNWSE, If(右, Cursors.SizeWE, If(下, Cursors.SizeNS, Cursors.Default)))
            If e.Button <> MouseButtons.Left OrElse Not (右 OrElse 下) Then Return
            F.Size = New Size(If(右, Math.Max(F.MinimumSize.Width, e.X + 边缘宽度 \ 2), F.Width), If(下, Math.Max(F.MinimumSize.Height, e.Y + 边缘宽度 \ 2), F.Height))
        End Sub

        ''' <summary>
        ''' Extends the glass frame over the whole form (dwmapi).
        ''' </summary>
        Friend Sub 启用Windows7风格(F As Form)
            Dim 边距 As New Padding(-1)
            DwmExtendFrameIntoClientArea(F.Handle, 边距)
        End Sub

        ''' <summary>
        ''' Mouse clicks go through the form to the windows below it.
        ''' </summary>
        Friend Sub 设置鼠标穿透(F As Form, 允许鼠标穿透 As Boolean)
            Dim 样式 = GetWindowLong(F.Handle, GWL_EXSTYLE)
            样式 = If(允许鼠标穿透, 样式 Or WS_EX_TRANSPARENT Or WS_EX_LAYERED, 样式 And Not WS_EX_TRANSPARENT)
            SetWindowLong(F.Handle, GWL_EXSTYLE, 样式)
        End Sub

        ''' <summary>
        ''' Whether a mask (遮罩层) is open on the host form, found the way 关闭窗体遮罩 finds them.
        ''' </summary>
        Friend Function 有窗体遮罩正在显示(宿主窗体 As Form) As Boolean
            For Each 窗体 As Form In Application.OpenForms
                If TypeOf 窗体 Is 遮罩层 AndAlso 窗体.Owner Is 宿主窗体 Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Gives the form the edge shadow (窗体投影), which follows it.
        ''' </summary>
        Friend Sub 应用窗体投影(F As Form, 投影透明度 As Single)
            Dim 投影 As New 窗体投影
            投影.AttachToOwner(F, 投影透明度)
        End Sub

        Friend Sub 取消窗体投影(F As Form)
            For Each 从属 In F.OwnedForms.OfType(Of 窗体投影)().ToList()
                从属.Close()
            Next
        End Sub

    End Module
End Namespace
