' Keeps overlay forms attached to a host form. A shared list holds one record per host, pairing
' its overlay forms with a parallel list of anchor and margin entries. Lookups find a record by
' host reference, and that record drives repositioning, visibility syncing and teardown of the
' overlays. Overlays can also be closed directly by scanning the application's open forms, either
' by owner or by caption.
Imports System.Drawing
Imports System.Windows.Forms
Imports WF = System.Windows.Forms
Namespace ZENRILIN
Partial Public Class 控件


    Partial Public Class Form窗体

        ''' <summary>
        ''' One record per host form, matched by reference rather than by equality.
        ''' </summary>
        Friend Shared _followInfos As List(Of 窗体跟随信息)
        ''' <summary>
        ''' 返回跟随信息
        ''' </summary>
        Friend Shared Function FindFollowInfo(inst As Object) As 窗体跟随信息
            ' Any exception, such as the list not yet being created, is reported as no record
            ' found.
            Try
                Dim i2 = _followInfos.Count - 1
                For I = 0 To i2
                    If _followInfos(I).宿主窗体 Is inst Then Return _followInfos(I)
                Next
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        Private Shared Sub RemoveFollowInfo(inst As Object, e As Object)
            Try
                Dim a = FindFollowInfo((inst))
                If a IsNot Nothing Then
                    ' Overlays are closed from the last to the first, then the record's bounds
                    ' list is cleared, before the record leaves the shared list.
                    For I = a.遮罩层集合.Count - 1 To 0 Step -1
                        a.遮罩层集合(I).Close()
                    Next
                    a.对应Bounds集合.Clear()
                    _followInfos.Remove(a)
                End If
            Catch ex As Exception
            End Try
        End Sub

        Private Shared Sub RepositionFollowers(ByVal inst As Object, ByVal e As Object)
            Dim a = FindFollowInfo((inst))
            If a Is Nothing Then Exit Sub
            Dim pframe As WF.Form = Nothing
            Dim host As WF.Form = a.宿主窗体
            For I = a.遮罩层集合.Count - 1 To 0 Step -1
                pframe = a.遮罩层集合(I)
                ' Padding is found by matching the overlay itself, but the anchor below is read by
                ' the same index I, so both collections must stay in step.
                Dim p = GetControlPadding(a.遮罩层集合(I), a)
                Select Case a.对应Bounds集合(I).锚定方向
                    Case 锚定方向.左上
                        pframe.Location = host.Location + CType(New Point(p.Left, p.Top), Size)
                    Case 锚定方向.右上
                        ' The overlay's top-left corner is placed inward from the host's edge. For
                        ' example, host Right=800, Top=100 with padding Right=50, Top=10 puts the
                        ' overlay at (750,110).
                        pframe.Location = New Point(host.Right - p.Right, host.Top + p.Top)
                    Case 锚定方向.右下
                        pframe.Location = New Point(host.Right - p.Right, host.Bottom - p.Bottom)
                    Case 锚定方向.左下
                        pframe.Location = New Point(host.Left + p.Left, host.Bottom - p.Bottom)
                End Select

            Next
        End Sub

        ''' <summary>
        ''' Does the same reference match as FindFollowInfo, but has no exception handling.
        ''' </summary>
        Private Shared Function FindFollowInfoForControl(inst As Object) As 窗体跟随信息
            For Each item In _followInfos
                If item.宿主窗体 Is inst Then Return item
            Next
            Return Nothing
        End Function

        Private Shared Function GetControlPadding(sender As Object, e As Object) As Padding
            Dim i As 窗体跟随信息 = e
            For Each item In i.对应Bounds集合
                If item.宿主 Is sender Then
                    Return item.遮罩边距
                End If
            Next
            ' With no matching entry, the overlay sits flush against the anchored corner.
            Return New Padding(0, 0, 0, 0)
        End Function

        Private Shared Sub DetachFollowers(ByVal inst As Object, ByVal e As Object)
            Dim a = FindFollowInfo((inst))
            If a Is Nothing Then Exit Sub
            For Index As Integer = a.遮罩层集合.Count - 1 To 0 Step -1
                ' Each overlay simply copies the host's current visibility.
                a.遮罩层集合(Index).Visible = a.宿主窗体.Visible
            Next
        End Sub

        ''' <summary>
        ''' 关闭窗体所有遮罩
        ''' </summary>
        ''' <param name="宿主窗体"></param>
        Public Shared Sub 关闭窗体遮罩(宿主窗体 As WF.Form)
            Try
                ' Matches are gathered first and closed afterwards, because closing a form changes
                ' OpenForms while it is being enumerated.
                Dim closeList As New List(Of WF.Form)
                For Each item As WF.Form In WF.Application.OpenForms
                    If TypeOf item Is 遮罩层 Then
                        If item.Owner Is 宿主窗体 Then
                            closeList.Add(item)
                        End If
                    End If
                Next
                For Each item In closeList
                    item.Close()
                Next
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' 关闭指定遮罩
        ''' </summary>
        ''' <param name="遮罩名称"></param>
        Public Shared Sub 关闭窗体遮罩(遮罩名称 As String)
            Try

                For Each item As WF.Form In WF.Application.OpenForms
                    If TypeOf item Is 遮罩层 Then
                        ' The comparison trims and ignores case, and only the first match is
                        ' closed before the loop exits.
                        If item.Text.Trim.ToLower = 遮罩名称.Trim.ToLower Then
                            item.Close()
                            Exit For
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try

        End Sub


    End Class

End Class
End Namespace
