' Keeps a shared registry of TextBoxes whose input is restricted. It also wraps the standard
' message, file, folder and colour dialogs, and adds helpers that turn collections into new lists.
' 限制输入为 is the only place the registry changes: a restricting mode adds the box to
' _restrictedTextBoxes and hooks KeyDown, Disposed and MouseDown, while 不限制 unhooks those same
' three handlers and drops the entry. The Disposed handler calls back into 限制输入为, so a disposed
' box leaves the registry. The dialog wrappers hand back results through callbacks, not return
' values: callers pass an action for the chosen result and, optionally, one for cancel.
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

Imports ZENRILIN.DS算法
Imports ZENRILIN.入口


Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' Runs when a hooked box is disposed. It unregisters the box through 限制输入为 so the registry no
    ''' longer holds the dead control or its three handlers.
    ''' </summary>
    Private Sub OnRestrictedTextBoxDisposed(sender As Object, e As Object)
        If 不存在(其中一个(_restrictedTextBoxes, Function(T) T.值 Is sender)) Then Return
        限制输入为(CType(sender, TextBox), TextBox输入方式.不限制)
    End Sub

    ''' <summary>
    ''' Cleans the clipboard on a right button press, so text pasted afterwards holds only
    ''' characters found in _allowedCharacters. For example, clipboard " a1b " is trimmed to "a1b";
    ''' if "a" and "b" are allowed but "1" is not, the clipboard becomes "ab".
    ''' </summary>
    Private Sub OnTextBoxRightClick(sender As Object, e As Object)
        ' Left and middle presses leave the clipboard alone.
        If CType(e, MouseEventArgs).Button <> MouseButtons.Right Then Return
        Dim 剪贴板文本 As String = Clipboard.GetText().Trim()
        Dim 允许的字符 As New List(Of String)
        Dim 有非法字符 As Boolean = False
        For Each 字符 As Char In 剪贴板文本
            ' Each character is looked up as a one-character string, not as a Char.
            If _allowedCharacters.Contains(字符.ToString()) Then
                允许的字符.Add(字符.ToString())
            Else
                有非法字符 = True
            End If
        Next
        ' When every character is allowed nothing is written back, so the clipboard keeps its
        ' original text, surrounding whitespace included.
        If 有非法字符 Then
            Clipboard.Clear()
            ' If no character survives, the clipboard is left cleared rather than set to an empty
            ' string.
            If 允许的字符.Count = 0 Then Return
            Clipboard.SetText(合并成字符串(允许的字符, ""))
        End If
    End Sub


    ''' <summary>
    ''' 限制文本框的输入项目
    ''' </summary>
    ''' <param name="Tb">要限制的文本框</param>
    ''' <param name="限制方式">输入限制方式</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub 限制输入为(Tb As TextBox, 限制方式 As TextBox输入方式)
        ' Looks up the box by reference; the result decides between unregistering and registering.
        Dim 已经限制了当前控件的 = 其中一个(_restrictedTextBoxes, Function(T) T.值 Is Tb)
        ' Already registered: only 不限制 has an effect here. A second call with another restricting
        ' mode leaves the stored mode and the handlers unchanged.
        If 存在(已经限制了当前控件的) Then
            ' Any exception while unhooking or removing is swallowed, so this branch never throws
            ' to the caller.
            Try
                If 限制方式 = TextBox输入方式.不限制 Then
                    If 存在(Tb) Then
                        ' These are the same three handlers added below, so a box that is
                        ' restricted again does not receive duplicate events.
                        RemoveHandler Tb.KeyDown, AddressOf HandleKeyDown
                        RemoveHandler Tb.Disposed, AddressOf OnRestrictedTextBoxDisposed
                        RemoveHandler Tb.MouseDown, AddressOf OnTextBoxRightClick
                    End If
                    移除(_restrictedTextBoxes, 已经限制了当前控件的)
                End If
            Catch ex As Exception

            End Try
        Else ''尚未限制则添加
            ' Not registered yet: stores the mode together with the box, then hooks the three
            ' handlers that act on registered boxes.
            _restrictedTextBoxes.添加(Tb, 限制方式)
            AddHandler Tb.KeyDown, AddressOf HandleKeyDown
            AddHandler Tb.Disposed, AddressOf OnRestrictedTextBoxDisposed
            AddHandler Tb.MouseDown, AddressOf OnTextBoxRightClick
        End If
    End Sub

    ''' <summary>
    ''' 弹出错误对话框
    ''' </summary>
    ''' <param name="错误消息">错误信息</param>
    ''' <param name="标题">要显示的标题信息</param>
    ''' <remarks></remarks>
    Public Sub 弹出错误(错误消息 As String, Optional 标题 As String = "")
        ' An empty title falls back to 信息Ⅰ. VB string equality treats Nothing as equal to "", so
        ' passing Nothing also gets the fallback.
        Dim 标题定稿 As String
        标题定稿 = 标题
        If 标题定稿 = "" Then 标题定稿 = 信息Ⅰ
        MsgBox(错误消息, MsgBoxStyle.Critical, 标题定稿)
    End Sub


    ''' <summary>
    ''' 弹出错误对话框
    ''' </summary>
    ''' <param name="错误消息">要显示的错误信息</param>
    ''' <param name="标题">要显示的标题信息</param>
    ''' <remarks></remarks>
    Public Sub 弹出错误(错误消息 As Exception, Optional 标题 As String = "")
        Dim 标题定稿 As String
        标题定稿 = 标题
        If 标题定稿 = "" Then 标题定稿 = 信息Ⅰ
        ' Only the exception's Message is shown; the stack trace and inner exceptions are not.
        MsgBox(错误消息.Message, MsgBoxStyle.Critical, 标题定稿)
    End Sub

    Public Sub 弹出消息(消息 As String, Optional 标题 As String = "")
        Dim 标题定稿 As String
        标题定稿 = 标题
        If 标题定稿 = "" Then 标题定稿 = 信息Ⅰ
        ' Same title rule as the error popup, but with the information icon.
        MsgBox(消息, MsgBoxStyle.Information, 标题定稿)
    End Sub

    Public Sub 弹出消息(消息 As Exception, Optional 标题 As String = "")
        Dim 标题定稿 As String
        标题定稿 = 标题
        If 标题定稿 = "" Then 标题定稿 = 信息Ⅰ
        ' Shows only the exception's Message, with the information icon.
        MsgBox(消息.Message, MsgBoxStyle.Information, 标题定稿)
    End Sub


    ''' <summary>
    ''' 打开文件对话框，支持一种要显示的扩展名筛选模式！
    ''' </summary>
    ''' <param name="标题">对话框标题</param>
    ''' <param name="默认扩展名">默认扩展名，类型必须与要显示的扩展名一致！</param>
    ''' <param name="要显示的扩展名">多个要显示的扩展名</param>
    ''' <param name="用户打开文件">用户使用该对话框打开文件时的返回操作！</param>
    ''' <param name="用户取消操作">用户取消时的操作，不处理空</param>
    ''' <remarks></remarks>
    Public Sub 打开文件对话框(标题 As String, 默认扩展名 As String, 要显示的扩展名() As String, 用户打开文件 As Action(Of String), Optional 用户取消操作 As Action = Nothing)
        ' Without a result callback the dialog is never created or shown.
        If 不存在(用户打开文件) Then Return
        Dim OFD As New System.Windows.Forms.OpenFileDialog
        OFD.Title = 标题
        Dim 筛选文本 As String
        ' With no extension array the filter falls back to 所有文件. Otherwise each extension becomes
        ' a description|pattern pair; for example, "txt" gives "txt|*.txt".
        If 不存在(要显示的扩展名) Then
            筛选文本 = 所有文件
        Else
            筛选文本 = 合并成字符串(提取字符串列表(要显示的扩展名, Function(扩展名) 扩展名 & "|*." & 扩展名), "")
        End If
        OFD.Filter = 筛选文本
        ' The dialog adds DefaultExt to a typed name that has no extension, which is why it should
        ' match a filter extension.
        OFD.DefaultExt = 默认扩展名
        ' Any result other than OK, including closing the window, counts as a cancel and runs only
        ' the optional cancel action.
        If OFD.ShowDialog() = DialogResult.OK Then
            用户打开文件(OFD.FileName)
        Else
            If 存在(用户取消操作) Then 用户取消操作()
        End If
    End Sub


    ''' <summary>
    ''' 打开文件对话框，仅支持一种要显示的扩展名筛选模式！
    ''' </summary>
    ''' <param name="标题">对话框标题</param>
    ''' <param name="默认扩展名">默认扩展名，类型必须为要显示的扩展名一致！</param>
    ''' <param name="用户打开文件">用户使用该对话框打开文件时的返回操作！</param>
    ''' <param name="用户取消操作">用户取消时的操作，不处理空</param>
    ''' <remarks></remarks>
    Public Sub 打开文件对话框(标题 As String, 默认扩展名 As String, 用户打开文件 As Action(Of String), Optional 用户取消操作 As Action = Nothing)
        打开文件对话框(标题, 默认扩展名, {默认扩展名}, 用户打开文件, 用户取消操作)
    End Sub

    ''' <summary>
    ''' 打开文件对话框，仅支持一种要显示的扩展名筛选模式！
    ''' </summary>
    ''' <param name="默认扩展名">默认扩展名，类型必须为要显示的扩展名一致！</param>
    ''' <param name="用户打开文件">用户使用该对话框打开文件时的返回操作！</param>
    ''' <param name="用户取消操作">用户取消时的操作，不处理空</param>
    ''' <remarks></remarks>
    Public Sub 打开文件对话框(默认扩展名 As String, 用户打开文件 As Action(Of String), Optional 用户取消操作 As Action = Nothing)
        打开文件对话框("请选择文件", 默认扩展名, {默认扩展名}, 用户打开文件, 用户取消操作)
    End Sub


    ''' <summary>
    ''' 保存文件对话框
    ''' </summary>
    ''' <param name="标题">对话框标题</param>
    ''' <param name="默认扩展名">默认扩展名</param>
    ''' <param name="要显示的扩展名">筛选器要显示的扩展名</param>
    ''' <param name="用户打开文件">用户点击保存返回的文件名</param>
    ''' <param name="用户取消操作">用户取消时的操作，不处理空</param>
    ''' <remarks></remarks>
    Public Sub 保存文件对话框(标题 As String, 默认扩展名 As String, 要显示的扩展名() As String, 用户打开文件 As Action(Of String), Optional 用户取消操作 As Action = Nothing)
        ' Same flow as the open dialog, but with SaveFileDialog; with no result callback, no
        ' dialog is shown.
        If 不存在(用户打开文件) Then Return
        Dim SFD As New SaveFileDialog
        SFD.Title = 标题
        Dim 筛选文本 As String
        If 不存在(要显示的扩展名) Then
            筛选文本 = 所有文件
        Else
            筛选文本 = 合并成字符串(提取字符串列表(要显示的扩展名, Function(扩展名) 扩展名 & "|*." & 扩展名), "")
        End If
        SFD.Filter = 筛选文本
        SFD.DefaultExt = 默认扩展名
        ' OK passes the chosen path to the callback; the file itself is not created or touched
        ' here.
        If SFD.ShowDialog() = DialogResult.OK Then
            用户打开文件(SFD.FileName)
        Else
            If 存在(用户取消操作) Then 用户取消操作()
        End If
    End Sub

    ''' <summary>
    ''' 保存文件对话框
    ''' </summary>
    ''' <param name="标题">对话框标题</param>
    ''' <param name="默认扩展名">默认扩展名</param>
    ''' <param name="要显示的扩展名">筛选器要显示的扩展名</param>
    ''' <param name="默认文件名">默认文件名</param>
    ''' <param name="用户打开文件">用户点击保存返回的文件名</param>
    ''' <param name="用户取消操作">用户取消时的操作，不处理空</param>
    ''' <remarks></remarks>
    Public Sub 保存文件对话框(标题 As String, 默认扩展名 As String, 要显示的扩展名() As String, 默认文件名 As String, 用户打开文件 As Action(Of String), Optional 用户取消操作 As Action = Nothing)
        If 不存在(用户打开文件) Then Return
        Dim SFD As New SaveFileDialog
        SFD.Title = 标题
        Dim 筛选文本 As String
        If 不存在(要显示的扩展名) Then
            筛选文本 = 所有文件
        Else
            筛选文本 = 合并成字符串(提取字符串列表(要显示的扩展名, Function(扩展名) 扩展名 & "|*." & 扩展名), "")
        End If
        SFD.Filter = 筛选文本
        SFD.DefaultExt = 默认扩展名
        ' Pre-fills the file name box; otherwise this matches the overload above.
        SFD.FileName = 默认文件名
        If SFD.ShowDialog() = DialogResult.OK Then
            用户打开文件(SFD.FileName)
        Else
            If 存在(用户取消操作) Then 用户取消操作()
        End If
    End Sub

    ''' <summary>
    ''' 保存文件对话框
    ''' </summary>
    ''' <param name="默认扩展名">默认扩展名</param>
    ''' <param name="用户打开文件">用户点击保存返回的文件名</param>
    ''' <param name="用户取消操作">用户取消时的操作，不处理空</param>
    ''' <remarks></remarks>
    Public Sub 保存文件对话框(默认扩展名 As String, 用户打开文件 As Action(Of String), Optional 用户取消操作 As Action = Nothing)
        保存文件对话框(信息.保存文件, 默认扩展名, {默认扩展名}, 用户打开文件, 用户取消操作)
    End Sub

    ''' <summary>
    ''' 保存文件对话框
    ''' </summary>
    ''' <param name="标题">对话框标题</param>
    ''' <param name="默认扩展名">默认扩展名</param>
    ''' <param name="默认文件名">默认文件名</param>
    ''' <param name="用户打开文件">用户点击保存返回的文件名</param>
    ''' <param name="用户取消操作">用户取消时的操作，不处理空</param>
    ''' <remarks></remarks>
    Public Sub 保存文件对话框(标题 As String, 默认扩展名 As String, 默认文件名 As String, 用户打开文件 As Action(Of String), Optional 用户取消操作 As Action = Nothing)
        保存文件对话框(标题, 默认扩展名, {默认扩展名}, 默认文件名, 用户打开文件, 用户取消操作)
    End Sub

    ''' <summary>
    ''' 保存文件对话框
    ''' </summary>
    ''' <param name="默认扩展名">默认扩展名</param>
    ''' <param name="默认文件名">默认文件名</param>
    ''' <param name="用户打开文件">用户点击保存返回的文件名</param>
    ''' <param name="用户取消操作">用户取消时的操作，不处理空</param>
    ''' <remarks></remarks>
    Public Sub 保存文件对话框(默认扩展名 As String, 默认文件名 As String, 用户打开文件 As Action(Of String), Optional 用户取消操作 As Action = Nothing)
        保存文件对话框(信息.保存文件, 默认扩展名, {默认扩展名}, 默认文件名, 用户打开文件, 用户取消操作)
    End Sub

    ''' <summary>
    ''' 打开文件夹选择文本框，
    ''' </summary>
    ''' <param name="宿主">标准的窗体或者控件，不可作为公共形参！</param>
    ''' <param name="用户打开文件夹">用户操作后的返回结果，不处理空</param>
    ''' <param name="用户取消操作">用户取消操作时的反馈，不处理空</param>
    ''' <remarks></remarks>
    Public Sub 打开文件夹对话框(宿主 As IWin32Window, 用户打开文件夹 As Action(Of String), Optional 用户取消操作 As Action = Nothing)
        ' Returns before creating the folder dialog when no result callback is given.
        If 不存在(用户打开文件夹) Then Return
        Dim FBD As New 文件.文件夹选择对话框
        ' The host window owns the dialog, so the dialog is modal to that form or control.
        If FBD.ShowDialog(宿主) = DialogResult.OK Then '打开文件夹选择文本框，
            用户打开文件夹(FBD.文件夹)
        Else
            If 存在(用户取消操作) Then 用户取消操作()
        End If
    End Sub

    ''' <summary>
    ''' 打开颜色选择框，使用弹窗模式，没有未定义值的说法！
    ''' </summary>
    ''' <param name="用户选定颜色">除非用户选择了自定义颜色，否则不会返回空值！</param>
    ''' <remarks></remarks>
    Public Sub 打开颜色选择对话框(用户选定颜色 As Action(Of Color))
        ' With no callback the dialog is never shown.
        If 不存在(用户选定颜色) Then Return
        Dim CD As New Windows.Forms.ColorDialog
        ' FullOpen opens the custom-colour panel at once; AnyColor lets the user choose any
        ' colour, not only the basic palette.
        CD.FullOpen = True
        CD.AnyColor = True
        Dim 返回的颜色 As Color = Color.Empty
        ' A cancel invokes nothing. The callback only ever receives a colour the user picked,
        ' never the Color.Empty starting value.
        If CD.ShowDialog() = DialogResult.OK Then
            返回的颜色 = CD.Color
            用户选定颜色(返回的颜色)
        End If
    End Sub

    ''' <summary>
    ''' 列表内元素会因【处理过程】返回空、为空列表而减少，而一旦减少，索引就无法对源列表保持一致，因此若要保持一致，请使用文本字典.转成列表(Of T2)
    ''' </summary>
    ''' <typeparam name="T1">源元素的类型</typeparam>
    ''' <typeparam name="T2">目标元素的类型</typeparam>
    ''' <param name="源对象">要提取信息的源列表对象</param>
    ''' <param name="处理过程">当字典内的每一个键值对需要执行的操作</param>
    ''' <param name="忽略空对象">是否忽略空值，如果为真，则目标列表在建立时就不会加入为空的列表项。</param>
    ''' <returns>若源对象不存在，则返回空，否则返回新建的列表</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function 生成列表(Of T1, T2)(源对象 As Generic.ICollection(Of T1), 处理过程 As Func(Of T1, Integer, T2), Optional 忽略空对象 As Boolean = False) As List(Of T2)
        ' Returns Nothing, not an empty list, for a null or empty source, so callers must check
        ' before using the result.
        If 源对象 Is Nothing OrElse 源对象.Count = 0 Then Return Nothing
        Dim NewList As New List(Of T2)
        For i1 As Integer = 0 To 源对象.Count - 1
            ' i1 is the source index, passed before any filtering. With source {a, b, c}, where b
            ' maps to Nothing and 忽略空对象 is True, the result is {f(a), f(c)}: f(c) sits at index 1
            ' although it was given index 2.
            Dim 过程结果 As T2 = 处理过程(源对象(i1), i1)
            ' For a value-type T2 the Is Nothing test is never true, so nothing is skipped. With
            ' 忽略空对象 False, Nothing results stay in the list.
            If 忽略空对象 AndAlso 过程结果 Is Nothing Then Continue For ''并不失败
            NewList.Add(过程结果)
        Next
        ' A list left empty because every result was skipped is also reported as Nothing.
        If NewList.Count = 0 Then Return Nothing Else Return NewList
    End Function

    ''' <summary>
    ''' 列表内元素会因【处理过程】返回空、为空列表而减少，而一旦减少，索引就无法对源列表保持一致，因此若要保持一致，请使用文本字典.转成列表(Of T2)
    ''' </summary>
    ''' <typeparam name="T1">源元素的类型</typeparam>
    ''' <typeparam name="T2">目标元素的类型</typeparam>
    ''' <param name="源对象">要提取信息的源列表对象</param>
    ''' <param name="处理过程">当字典内的每一个键值对需要执行的操作</param>
    ''' <param name="忽略空对象">是否忽略空值，如果为真，则目标列表在建立时就不会加入为空的列表项。</param>
    ''' <returns>若源对象不存在，则返回空，否则返回新建的列表</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function 生成列表(Of T1, T2)(源对象 As Generic.ICollection(Of T1), 处理过程 As Func(Of T1, T2), Optional 忽略空对象 As Boolean = False) As List(Of T2)
        ' Same as the indexed overload above, but the delegate receives only the element.
        If 源对象 Is Nothing OrElse 源对象.Count = 0 Then Return Nothing
        Dim NewList As New List(Of T2)
        For i1 As Integer = 0 To 源对象.Count - 1
            Dim 过程结果 As T2 = 处理过程(源对象(i1))
            If 忽略空对象 AndAlso 过程结果 Is Nothing Then Continue For ''并不失败
            NewList.Add(过程结果)
        Next
        If NewList.Count = 0 Then Return Nothing Else Return NewList
    End Function

    ''' <summary>
    ''' 列表内元素会因【处理过程】返回空、为空列表而减少，而一旦减少，索引就无法对源列表保持一致，因此若要保持一致，请使用文本字典.转成列表(Of T2)
    ''' </summary>
    ''' <typeparam name="T1">源元素的类型</typeparam>
    ''' <typeparam name="T2">目标元素的类型</typeparam>
    ''' <param name="源对象">要提取信息的源列表对象</param>
    ''' <param name="处理过程">当字典内的每一个键值对需要执行的操作</param>
    ''' <param name="忽略空对象">是否忽略空值，如果为真，则目标列表在建立时就不会加入为空的列表项。</param>
    ''' <returns>若源对象不存在，则返回空，否则返回新建的列表</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function 生成列表(Of T1, T2)(源对象 As Generic.IEnumerable(Of T1), 处理过程 As Func(Of T1, Integer, T2), Optional 忽略空对象 As Boolean = False) As List(Of T2)
        ' These overloads count and index the source by position instead of enumerating it once,
        ' so the source must yield the same elements on every pass.
        If 源对象 Is Nothing OrElse 源对象.Count = 0 Then Return Nothing
        Dim NewList As New List(Of T2)
        For i1 As Integer = 0 To 源对象.Count - 1
            Dim 过程结果 As T2 = 处理过程(源对象(i1), i1)
            If 忽略空对象 AndAlso 过程结果 Is Nothing Then Continue For ''并不失败
            NewList.Add(过程结果)
        Next
        If NewList.Count = 0 Then Return Nothing Else Return NewList
    End Function

    ''' <summary>
    ''' 列表内元素会因【处理过程】返回空、为空列表而减少，而一旦减少，索引就无法对源列表保持一致，因此若要保持一致，请使用文本字典.转成列表(Of T2)
    ''' </summary>
    ''' <typeparam name="T1">源元素的类型</typeparam>
    ''' <typeparam name="T2">目标元素的类型</typeparam>
    ''' <param name="源对象">要提取信息的源列表对象</param>
    ''' <param name="处理过程">当字典内的每一个键值对需要执行的操作</param>
    ''' <param name="忽略空对象">是否忽略空值，如果为真，则目标列表在建立时就不会加入为空的列表项。</param>
    ''' <returns>若源对象不存在，则返回空，否则返回新建的列表</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function 生成列表(Of T1, T2)(源对象 As Generic.IEnumerable(Of T1), 处理过程 As Func(Of T1, T2), Optional 忽略空对象 As Boolean = False) As List(Of T2)
        ' Element-only form of the IEnumerable overload; empty input, or input where every result
        ' is skipped, likewise gives Nothing.
        If 源对象 Is Nothing OrElse 源对象.Count = 0 Then Return Nothing
        Dim NewList As New List(Of T2)
        For i1 As Integer = 0 To 源对象.Count - 1
            Dim 过程结果 As T2 = 处理过程(源对象(i1))
            If 忽略空对象 AndAlso 过程结果 Is Nothing Then Continue For ''并不失败
            NewList.Add(过程结果)
        Next
        If NewList.Count = 0 Then Return Nothing Else Return NewList
    End Function

End Module
End Namespace
