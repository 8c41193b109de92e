' Lets a pen be attached to a control, and adds small helpers for ListView, DataTable, TextBox and
' NumericUpDown. The shared _controlPens list pairs each registered control with its pen.
' AttachPenPaint adds or updates a control's entry and hooks the control's Paint and
' HandleDestroyed events. OnControlPaint looks up the sender's entry and styles every TextBox
' found under the sender. OnControlDestroyed removes the entry. Each DataRow helper uses column 0
' as the item text and the later columns as sub-items.
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

Namespace ZENRILIN.神扩展
    Partial Public Module 神扩展
        '文本框画笔

        Private Sub AttachPenPaint(ByVal 文本框 As Object, ByVal 画笔 As Object)
            ' Both the control and the pen are cast from Object here, so an argument of the wrong
            ' type throws inside the outer Try and the call quietly does nothing.
            Dim v画笔 As New ControlPenPainter
            v画笔.Pen = CType(画笔, Pen)
            v画笔.Target = CType(文本框, Control)
            Try
                ' Removing the handlers before adding them keeps repeated calls for the same
                ' control from stacking duplicate Paint or HandleDestroyed handlers.
                RemoveHandler v画笔.Target.Paint, AddressOf OnControlPaint
                RemoveHandler v画笔.Target.HandleDestroyed, AddressOf OnControlDestroyed
                AddHandler v画笔.Target.Paint, AddressOf OnControlPaint
                AddHandler v画笔.Target.HandleDestroyed, AddressOf OnControlDestroyed
                ' Searches for an entry that already matches this control. If one is found, only
                ' its pen is replaced, so this path keeps at most one entry per control.
                Dim v项 As DORVAZO.键值II(Of Control, Pen) = 其中一个(Of DORVAZO.键值II(Of Control, Pen))(_controlPens, AddressOf v画笔.MatchesTarget)
                If Not 存在(Of DORVAZO.键值II(Of Control, Pen))(v项) Then
                    _controlPens.添加(v画笔.Target, v画笔.Pen)
                Else
                    v项.值2 = v画笔.Pen
                End If
                Try
                    移除(Of DORVAZO.键值II(Of Control, Pen))(_controlPens, AddressOf DelegateCache.Instance.IsValueEmpty)
                Catch ex As Exception
                End Try
                ' Invalidate queues a repaint so the new pen shows on the next Paint.
                v画笔.Target.Invalidate()
                ' The immediate PaintControl call is made only when the control has a handle,
                ' because invoking needs one. Otherwise the queued Paint is left to do the work.
                If v画笔.Target.IsHandleCreated Then
                    ControlInvoker.Invoke(v画笔.Target, New Action(Of Control)(AddressOf v画笔.PaintControl), False, ControlInvoker.InvokeOrBeginInvoke)
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Runs on every Paint of a registered control, and also of a control whose handlers remain
        ''' after its entry was removed.
        ''' </summary>
        Private Sub OnControlPaint(ByVal sender As Object, ByVal e As Object)
            Dim v参数 As New PaintArgsState
            v参数.Sender = sender
            v参数.PaintArgs = CType(e, PaintEventArgs)
            Try
                Dim v绘制 As New PaintWorkState
                v绘制.Context = v参数
                v绘制.Entry = 其中一个(Of DORVAZO.键值II(Of Control, Pen))(_controlPens, AddressOf v绘制.Context.MatchesSender)
                ' A sender with no entry in _controlPens is skipped.
                If 不存在(Of DORVAZO.键值II(Of Control, Pen))(v绘制.Entry) Then
                    Exit Sub
                End If
                Dim 文本框 As Control = CType(v绘制.Context.Sender, Control)
                ' False is passed through to 找到控件. A Nothing result means there is nothing to
                ' style, so the handler exits.
                Dim v找到控件 As TextBox() = 找到控件(Of TextBox)(文本框, False)
                If v找到控件 Is Nothing Then Exit Sub
                遍历(Of TextBox)(CType(v找到控件, ICollection(Of TextBox)), AddressOf v绘制.StyleTextBox)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' When the handle is destroyed, the sender's entries are removed so the list does not keep
        ''' pens for dead controls. The event handlers themselves stay attached.
        ''' </summary>
        Private Sub OnControlDestroyed(ByVal sender As Object, ByVal e As Object)
            Dim v移除 As New ControlRemovalState
            v移除.Target = sender
            Try
                移除(Of DORVAZO.键值II(Of Control, Pen))(_controlPens, AddressOf v移除.MatchesByReflection)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' 清空所有项(快速)
        ''' </summary>
        ''' <param name="Lv"></param>
        ''' <remarks></remarks>
        <Extension()> Public Sub 清空所有项(ByVal Lv As ListView)
            ' The loop body runs exactly once, because Exit Sub ends it on the first pass.
            While 1 = 1
                GetItems(Lv).Clear()

                Exit Sub
            End While
        End Sub

        ''' <summary>
        ''' 清空所有分组(快速)
        ''' </summary>
        ''' <param name="Lv"></param>
        ''' <remarks></remarks>
        <Extension()> Public Sub 清空所有分组(ByVal Lv As ListView)
            While 1 = 1
                Lv.Groups.Clear()

                Exit Sub
            End While
        End Sub

        ''' <summary>
        ''' 清空所有项和分组(快速)
        ''' </summary>
        ''' <param name="Lv"></param>
        ''' <remarks></remarks>
        <Extension()> Public Sub 清空所有项和分组(ByVal Lv As ListView)
            While 1 = 1
                ' Items are cleared before groups, so no item is left pointing at a group that has
                ' been removed.
                Lv.Items.Clear()
                Lv.Groups.Clear()

                Exit Sub
            End While
        End Sub

        ''' <summary>
        ''' DataTable是否不存在或者没有行(快速)
        ''' </summary>
        ''' <param name="Dt"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Extension()> Public Function 不存在或没有行(ByVal Dt As DataTable) As Boolean
            ' Returns True when the table is Nothing or has zero rows. For example, a table with 3
            ' rows gives False.
            While 1 = 1
                If Dt IsNot Nothing Then
                    If Dt.Rows.Count <> 0 Then Return False
                End If
                Return True
            End While
        End Function

        ''' <summary>
        ''' 创建可以接收DS属性绘制的目标LV项(DataRow)
        ''' </summary>
        ''' <param name="R"></param>
        ''' <remarks></remarks>
        <Extension()> Public Function 创建ListViewItem(ByVal R As DataRow) As ListViewItem
            ' Example: a row ("A", 5, DBNull) gives Text "A" and the added sub-items "5" and "". A
            ' value that CStr cannot convert also becomes "", so column positions stay aligned.
            Dim LvI As New ListViewItem
            '依次增加子项
            For i As Integer = 1 To R.ItemArray.Length - 1 Step 1
                Try
                    '添加子项
                    Dim vDR As Object = R.ItemArray(i)
                    ' DBNull and Nothing become an empty sub-item so later columns keep their
                    ' positions. A value CStr cannot convert also becomes an empty sub-item.
                    If IsDBNull(vDR) OrElse vDR Is Nothing Then
                        AddSubItemText(GetSubItems(LvI), "")
                    Else
                        AddSubItemText(GetSubItems(LvI), CStr(vDR))
                    End If
                Catch ex As Exception
                    AddSubItemText(GetSubItems(LvI), "")
                End Try
            Next
            '将itemname添加到项
            Dim itemname As Object = R(0)
            ' A DBNull or Nothing in column 0 gives an empty item text rather than an error.
            If IsDBNull(itemname) OrElse itemname Is Nothing Then
                LvI.Text = ""
            Else
                LvI.Text = CStr(itemname)
            End If
            Return LvI
        End Function

        ''' <summary>
        ''' 创建可以接收DS属性绘制的目标LV项,同时分组(DataRow,ListViewGroup)
        ''' </summary>
        ''' <param name="R"></param>
        ''' <param name="组">属于组</param>
        ''' <remarks></remarks>
        <Extension()> Public Function 创建ListViewItem(ByVal R As DataRow, ByVal 组 As ListViewGroup) As ListViewItem
            ' Builds the item the same way as the overload without a group, then assigns it to the
            ' given group.
            Dim LvI As New ListViewItem
            '依次增加子项
            For i As Integer = 1 To R.ItemArray.Length - 1 Step 1
                Try
                    '添加子项
                    Dim vDR As Object = R.ItemArray(i)
                    '如果文本整行删除，则自动添加一个空值占位！
                    If IsDBNull(vDR) OrElse vDR Is Nothing Then
                        AddSubItemText(GetSubItems(LvI), "")
                    Else
                        AddSubItemText(GetSubItems(LvI), CStr(vDR))
                    End If
                Catch ex As Exception
                    AddSubItemText(GetSubItems(LvI), "")
                End Try
            Next
            '将itemname添加到项
            Dim itemname As Object = R(0)
            If IsDBNull(itemname) OrElse itemname Is Nothing Then
                LvI.Text = ""
            Else
                LvI.Text = CStr(itemname)
            End If
            ' The group is set on the item only. The item is not added to any ListView here.
            LvI.Group = 组
            Return LvI
        End Function

        ''' <summary>
        ''' 自动激活并全选文字
        ''' </summary>
        ''' <param name="Tb"></param>
        ''' <remarks></remarks>
        <Extension()> Public Sub 激活并全选文本(ByVal Tb As TextBox)
            While 1 = 1
                ' Focus comes before SelectAll so the box is active when its text is selected.
                Tb.Focus()
                Tb.SelectAll()

                Exit Sub
            End While
        End Sub

        ''' <summary>
        ''' 自动激活并全选文字
        ''' </summary>
        ''' <param name="Nb"></param>
        ''' <remarks></remarks>
        <Extension()> Public Sub 激活并全选文本(ByVal Nb As NumericUpDown)
            While 1 = 1
                Nb.Focus()

                ' The box must already have focus, because SendKeys sends the key sequence
                ' returned by ResourceTextLookup to the active control.
                SendKeys.Send(ResourceTextLookup.Invoke(7150, ResourceTextLookup.Slot01))

                Exit Sub
            End While
        End Sub

        ''' <summary>
        ''' 去除某一文本框内头尾空格后的字符串
        ''' </summary>
        ''' <param name="Tb"></param>
        ''' <remarks></remarks>
        <Extension()> Function 去除头尾空格后的字符串(ByVal Tb As TextBox) As String
            If True Then
                ' Trim removes only leading and trailing spaces. For example, "  ab c " becomes
                ' "ab c".
                Return Trim(Tb.Text)
            End If
        End Function
    End Module
End Namespace
