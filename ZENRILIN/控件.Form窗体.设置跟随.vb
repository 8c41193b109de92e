Namespace ZENRILIN
Partial Public Class 控件

    Partial Public Class Form窗体

        ''' <summary>
        ''' Registers (or, with 取消, removes) a form that follows its host: it keeps its present
        ''' distance to the host's 锚定方向 corner while the host moves or is resized, shows and hides
        ''' with it and is let go when the host closes (the handlers of 控件.Form窗体.跟随处理.vb).
        ''' </summary>
        Friend Shared Sub 设置跟随(跟随窗体 As Form, 宿主 As Form, 方向 As 锚定方向, 取消 As Boolean)
            If _followInfos Is Nothing Then _followInfos = New List(Of 窗体跟随信息)
            Dim a = FindFollowInfo(宿主)
            If 取消 Then
                Dim i = If(a Is Nothing, -1, a.遮罩层集合.IndexOf(跟随窗体))
                If i >= 0 Then
                    a.遮罩层集合.RemoveAt(i)
                    a.对应Bounds集合.RemoveAt(i)
                End If
                Return
            End If
            If a Is Nothing Then
                a = New 窗体跟随信息 With {.宿主窗体 = 宿主}
                _followInfos.Add(a)
                AddHandler 宿主.Move, AddressOf RepositionFollowers
                AddHandler 宿主.Resize, AddressOf RepositionFollowers
                AddHandler 宿主.VisibleChanged, AddressOf DetachFollowers
                AddHandler 宿主.FormClosed, AddressOf RemoveFollowInfo
            End If
            Dim 边距 As Padding
            Select Case 方向
                Case 锚定方向.左上 : 边距 = New Padding(跟随窗体.Left - 宿主.Left, 跟随窗体.Top - 宿主.Top, 0, 0)
                Case 锚定方向.右上 : 边距 = New Padding(0, 跟随窗体.Top - 宿主.Top, 宿主.Right - 跟随窗体.Left, 0)
                Case 锚定方向.右下 : 边距 = New Padding(0, 0, 宿主.Right - 跟随窗体.Left, 宿主.Bottom - 跟随窗体.Top)
                Case 锚定方向.左下 : 边距 = New Padding(跟随窗体.Left - 宿主.Left, 0, 0, 宿主.Bottom - 跟随窗体.Top)
            End Select
            a.遮罩层集合.Add(跟随窗体)
            a.对应Bounds集合.Add(New 跟随位置 With {.宿主 = 跟随窗体, .锚定方向 = 方向, .遮罩边距 = 边距})
        End Sub

    End Class

End Class
End Namespace
