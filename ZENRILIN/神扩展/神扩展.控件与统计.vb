' Gathers two kinds of helpers. The first are thin wrappers that hand a WinForms control (form,
' tree view, button, progress bar, text box or combo box) to a helper's Invoke together with an
' operation constant. The second are statistics over collections, which turn each element into a
' Decimal by formatting it with ToString and converting that text with CDec, so elements or
' selector results must print as numbers. The position lookups pair every element with an Integer
' through 遍历 and a state object's add method, reuse 最大值 or 最小值 over those pairs, and read the
' winning pair's position back by property name. The amount-in-words overloads all forward to
' RmbAmountConverter, and floating-point inputs are widened to Decimal first.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ZENRILIN.DS加密
Imports ZENRILIN.DORVAZO
Imports ZENRILIN.DS控制台
Imports ZENRILIN.系统
Imports ZENRILIN.系统.自适应
Imports ZENRILIN.系统.线程
Imports ZENRILIN.系统.虚函窗体
Imports ZENRILIN.系统.运行状态

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' 窗体专用,透明窗体样式显示图像
    ''' </summary>
    ''' <param name="要显示透明图像的窗体"></param>
    ''' <param name="要显示的透明图像"></param>
    ''' <param name="透明度_0到255"></param>
    Public Sub 透明窗体样式显示图像(要显示透明图像的窗体 As Form, 要显示的透明图像 As Bitmap, 透明度_0到255 As Byte)
        ' The opacity byte is passed through unchanged; the two-argument overload below supplies
        ' 255 for it.
        FormImageShower.Invoke(要显示透明图像的窗体, 要显示的透明图像, 透明度_0到255, FormImageShower.ShowAsBackground)
    End Sub

    ''' <summary>
    ''' 窗体专用,透明窗体样式显示图像
    ''' </summary>
    ''' <param name="要显示透明图像的窗体"></param>
    ''' <param name="要显示的透明图像"></param>
    Public Sub 透明窗体样式显示图像(要显示透明图像的窗体 As Form, 要显示的透明图像 As Bitmap)
        ' Same call as the overload above, with the opacity fixed at 255, the top of the byte
        ' range.
        FormImageShower.Invoke(要显示透明图像的窗体, 要显示的透明图像, 255, FormImageShower.ShowAsBackground)
    End Sub


    Public Function 添加路径节点(
ByVal T As TreeView,
ByVal 节点路径 As String
) As TreeNode
        ' Adding and finding a path share TreePathNodeHolder and differ only in the operation
        ' constant, so both return a TreeNode from the same helper.
        Return TreePathNodeHolder.Invoke(T, 节点路径, TreePathNodeHolder.AddPath)
    End Function

    Public Function 导出节点(
ByVal T As TreeView
) As String()
        Return TreeExporter.Invoke(T, TreeExporter.ExportPaths)
    End Function

    Public Sub 导出节点(
ByVal T As TreeView,
ByVal 保存路径 As String
)
        ' The folder step runs first, so ExportPathPreparer has handled 保存路径 before
        ' TreePathCommands saves the tree to that path.
        ExportPathPreparer.Invoke(保存路径, True, ExportPathPreparer.CreateFolder)
        TreePathCommands.Invoke(T, 保存路径, TreePathCommands.SaveToFile)
    End Sub
    Public Sub 添加路径节点(
ByVal T As TreeView,
ByVal 节点路径数组() As String
)
        ' The array overload and the read-only collection overload go to the same AddPaths
        ' operation.
        TreePathsAdder.Invoke(T, 节点路径数组, TreePathsAdder.AddPaths)
    End Sub
    Public Sub 添加路径节点(
ByVal T As TreeView,
ByVal 节点路径数组 As ObjectModel.ReadOnlyCollection(Of String)
)
        TreePathsAdder.Invoke(T, 节点路径数组, TreePathsAdder.AddPaths)
    End Sub

    Public Function 通过路径查找节点(
ByVal Tv As TreeView,
ByVal 路径 As String
) As TreeNode
        Return TreePathNodeHolder.Invoke(Tv, 路径, TreePathNodeHolder.FindPath)
    End Function

    Public Sub 清除指定路径节点的子节点(
ByVal Tv As TreeView,
ByVal 路径 As String
)
        TreePathCommands.Invoke(Tv, 路径, TreePathCommands.ClearChildren)
    End Sub

    Public Sub 添加盾牌小图标(ByVal Btn As Button)
        ' Showing the shield and clearing the image both go through ButtonShieldSetter, while
        ' setting a bitmap icon uses ButtonIconSetter.
        ButtonShieldSetter.Invoke(Btn, ButtonShieldSetter.ShowShield)
    End Sub

    Public Sub 设置图标(ByVal Btn As Button, 图标 As Bitmap)
        ButtonIconSetter.Invoke(Btn, 图标, ButtonIconSetter.SetIcon)
    End Sub

    Public Sub 清除图标(ByVal Btn As Button)
        ButtonShieldSetter.Invoke(Btn, ButtonShieldSetter.ClearImage)
    End Sub

    Public Sub 设置进度条状态(
ByVal 进度条 As ProgressBar,
ByVal 状态 As Win7特性.进度条状态
)
        ProgressBarStateSetter.Invoke(进度条, 状态, ProgressBarStateSetter.SetState)
    End Sub

    ''' <summary>
    ''' 此功能不支持多行文本模式
    ''' </summary>
    ''' <param name="Tb"></param>
    ''' <param name="提示文本"></param>
    <ComponentModel.Description("此功能不支持多行文本模式")>
    Public Sub 设置水印文本(
ByVal Tb As TextBox,
ByVal 提示文本 As String
)
        ' Text boxes and combo boxes each have separate helpers for setting and for clearing the
        ' cue banner.
        TextBoxWatermarkSetApi.Invoke(Tb, 提示文本, TextBoxWatermarkSetApi.SetCueBanner)
    End Sub

    Public Sub 清除水印文本(
ByVal Tb As TextBox
)
        TextBoxWatermarkClearApi.Invoke(Tb, TextBoxWatermarkClearApi.ClearCueBanner)
    End Sub

    Public Sub 设置水印文本(
ByVal Cb As ComboBox,
ByVal 提示文本 As String
)
        ComboBoxWatermarkSetApi.Invoke(Cb, 提示文本, ComboBoxWatermarkSetApi.SetCueBanner)
    End Sub

    Public Sub 清除水印文本(
ByVal Cb As ComboBox
)
        ComboBoxWatermarkClearApi.Invoke(Cb, ComboBoxWatermarkClearApi.ClearCueBanner)
    End Sub

    Public Function 标题(
ByVal Fm As Form
) As String
        Return FormTitleReader.Invoke(Fm, FormTitleReader.FormText)
    End Function

    ''' <summary>
    ''' Uses LINQ Max, so T must be comparable; an empty collection throws for value types and
    ''' returns Nothing for reference types.
    ''' </summary>
    Public Function 最大值(Of T)(V As ICollection(Of T)) As T
        Return V.Max()
    End Function

    ''' <summary>
    ''' Each item is cast to T, passed to the selector, and the result's text is converted by CDec;
    ''' a selector that returns Nothing or non-numeric text makes the call fail. Starting from
    ''' Decimal.MinValue with a strict greater-than keeps the first of equal maxima, so values 3, 7,
    ''' 7 select the first 7. An empty collection returns the default of T.
    ''' </summary>
    Public Function 最大值(Of T)(V As ICollection, 比较目标 As Func(Of T, Object)) As T
        Dim 当前最大 As Decimal = Decimal.MinValue
        Dim 结果 As T
        结果 = Nothing
        For Each 项 As Object In V
            Dim 值 As Decimal = CDec(比较目标(CType(项, T)).ToString)
            If 值 > 当前最大 Then
                结果 = CType(项, T)
                当前最大 = 值
            End If
        Next
        Return 结果
    End Function

    ''' <summary>
    ''' Each item is paired with the Integer that 遍历 hands to AddEntry, and the collected pairs come
    ''' back from 键值列表 as a list.
    ''' </summary>
    Public Function 最大值位置(Of T)(V As ICollection, 比较目标 As Func(Of T, Object)) As Integer
        Dim 状态 As New IndexedObjectSetter(Of T)
        状态._entries = New DORVAZO.DualValueEntryCollection(Of Integer, T)
        遍历(Of Object)(V, New Action(Of Object, Integer)(AddressOf 状态.AddEntry))
        Dim 列表 As List(Of DORVAZO.键值II(Of Integer, T)) = 状态._entries.键值列表
        Dim 选择器 As Func(Of Object, Object)
        ' The caller's selector is applied to the item (值2) of each position/item pair.
        选择器 = Function(对 As Object) 比较目标(CType(对, DORVAZO.键值II(Of Integer, T)).值2)
        ' 最大值 picks the pair with the largest selected value, keeping the earliest of equal
        ' maxima. CallByName then reads that pair's property named by SlotHolder107, and CInt
        ' turns it into the returned position.
        Return CInt(CallByName(最大值(Of Object)(列表, 选择器), SlotHolder107.Invoke(9222, SlotHolder107.Slot01), CallType.Get))
    End Function

    ''' <summary>
    ''' Mirror of the method above, finding the pair with the smallest selected value through 最小值.
    ''' </summary>
    Public Function 最小值位置(Of T)(V As ICollection, 比较目标 As Func(Of T, Object)) As Integer
        Dim 状态 As New MinPositionState(Of T)
        状态._entries = New DORVAZO.DualValueEntryCollection(Of Integer, T)
        遍历(Of Object)(V, New Action(Of Object, Integer)(AddressOf 状态.AddEntry))
        Dim 列表 As List(Of DORVAZO.键值II(Of Integer, T)) = 状态._entries.键值列表
        Dim 选择器 As Func(Of Object, Object)
        选择器 = Function(对 As Object) 比较目标(CType(对, DORVAZO.键值II(Of Integer, T)).值2)
        Return CInt(CallByName(最小值(Of Object)(列表, 选择器), SlotHolder107.Invoke(9222, SlotHolder107.Slot01), CallType.Get))
    End Function

    ''' <summary>
    ''' Same pairing as the non-generic overload, but items reach AddValue already typed as T, so no
    ''' cast happens while they are collected.
    ''' </summary>
    Public Function 最大值位置(Of T)(V As ICollection(Of T), 比较目标 As Func(Of T, Object)) As Integer
        Dim 状态 As New GenericMaxPositionState(Of T)
        状态._entries = New DORVAZO.DualValueEntryCollection(Of Integer, T)
        遍历(Of T)(V, New Action(Of T, Integer)(AddressOf 状态.AddValue))
        Dim 列表 As List(Of DORVAZO.键值II(Of Integer, T)) = 状态._entries.键值列表
        Dim 选择器 As Func(Of Object, Object)
        选择器 = Function(对 As Object) 比较目标(CType(对, DORVAZO.键值II(Of Integer, T)).值2)
        Return CInt(CallByName(最大值(Of Object)(列表, 选择器), SlotHolder107.Invoke(9222, SlotHolder107.Slot01), CallType.Get))
    End Function

    Public Function 最小值位置(Of T)(V As ICollection(Of T), 比较目标 As Func(Of T, Object)) As Integer
        Dim 状态 As New GenericMinPositionState(Of T)
        状态._entries = New DORVAZO.DualValueEntryCollection(Of Integer, T)
        遍历(Of T)(V, New Action(Of T, Integer)(AddressOf 状态.AddValue))
        Dim 列表 As List(Of DORVAZO.键值II(Of Integer, T)) = 状态._entries.键值列表
        Dim 选择器 As Func(Of Object, Object)
        选择器 = Function(对 As Object) 比较目标(CType(对, DORVAZO.键值II(Of Integer, T)).值2)
        Return CInt(CallByName(最小值(Of Object)(列表, 选择器), SlotHolder107.Invoke(9222, SlotHolder107.Slot01), CallType.Get))
    End Function

    ''' <summary>
    ''' With no caller selector, the compared value comes from a selector cached per type argument.
    ''' </summary>
    Public Function 最大值位置(Of T)(V As ICollection) As Integer
        Dim 状态 As New KeyedObjectSetter(Of T)
        状态._entries = New DORVAZO.DualValueEntryCollection(Of Integer, T)
        遍历(Of Object)(V, New Action(Of Object, Integer)(AddressOf 状态.AddEntry))
        Dim 列表 As List(Of DORVAZO.键值II(Of Integer, T)) = 状态._entries.键值列表
        Dim 选择器 As Func(Of Object, Object)
        ' The delegate is created once per T and stored in a shared field, and later calls with
        ' the same T reuse it. Two calls arriving together may each create one; both bind the same
        ' method, and the last write is kept.
        If MaxPositionPlainSelectorCache(Of T).Converter IsNot Nothing Then
            选择器 = MaxPositionPlainSelectorCache(Of T).Converter
        Else
            选择器 = New Func(Of Object, Object)(AddressOf MaxPositionPlainSelectorCache(Of T).Instance.Read)
            MaxPositionPlainSelectorCache(Of T).Converter = 选择器
        End If
        Return CInt(CallByName(最大值(Of Object)(列表, 选择器), SlotHolder107.Invoke(9222, SlotHolder107.Slot01), CallType.Get))
    End Function

    Public Function 最小值位置(Of T)(V As ICollection) As Integer
        Dim 状态 As New ListObjectSetter(Of T)
        状态._entries = New DORVAZO.DualValueEntryCollection(Of Integer, T)
        遍历(Of Object)(V, New Action(Of Object, Integer)(AddressOf 状态.AddEntry))
        Dim 列表 As List(Of DORVAZO.键值II(Of Integer, T)) = 状态._entries.键值列表
        Dim 选择器 As Func(Of Object, Object)
        ' Same per-T caching as the maximum overload, held in its own cache class.
        If MinPositionPlainSelectorCache(Of T).cachedSelector IsNot Nothing Then
            选择器 = MinPositionPlainSelectorCache(Of T).cachedSelector
        Else
            选择器 = New Func(Of Object, Object)(AddressOf MinPositionPlainSelectorCache(Of T).SelectorTarget.Select2)
            MinPositionPlainSelectorCache(Of T).cachedSelector = 选择器
        End If
        Return CInt(CallByName(最小值(Of Object)(列表, 选择器), SlotHolder107.Invoke(9222, SlotHolder107.Slot01), CallType.Get))
    End Function

    Public Function 最大值位置(Of T)(V As ICollection(Of T)) As Integer
        Dim 状态 As New GenericMaxPositionPlainState(Of T)
        状态.indexMap = New DORVAZO.DualValueEntryCollection(Of Integer, T)
        遍历(Of T)(V, New Action(Of T, Integer)(AddressOf 状态.AddIndex))
        Dim 列表 As List(Of DORVAZO.键值II(Of Integer, T)) = 状态.indexMap.键值列表
        Dim 选择器 As Func(Of Object, Object)
        ' Generic-collection variant of the cached selector, again built once per T and reused.
        If GenericMaxPositionPlainSelectorCache(Of T).cachedSelector IsNot Nothing Then
            选择器 = GenericMaxPositionPlainSelectorCache(Of T).cachedSelector
        Else
            选择器 = New Func(Of Object, Object)(AddressOf GenericMaxPositionPlainSelectorCache(Of T).SelectorTarget.Select2)
            GenericMaxPositionPlainSelectorCache(Of T).cachedSelector = 选择器
        End If
        Return CInt(CallByName(最大值(Of Object)(列表, 选择器), SlotHolder107.Invoke(9222, SlotHolder107.Slot01), CallType.Get))
    End Function

    Public Function 最小值位置(Of T)(V As ICollection(Of T)) As Integer
        Dim 状态 As New GenericMinPositionPlainState(Of T)
        状态.indexMap = New DORVAZO.DualValueEntryCollection(Of Integer, T)
        遍历(Of T)(V, New Action(Of T, Integer)(AddressOf 状态.AddIndex))
        Dim 列表 As List(Of DORVAZO.键值II(Of Integer, T)) = 状态.indexMap.键值列表
        Dim 选择器 As Func(Of Object, Object)
        If GenericMinPositionPlainSelectorCache(Of T).cachedSelector IsNot Nothing Then
            选择器 = GenericMinPositionPlainSelectorCache(Of T).cachedSelector
        Else
            选择器 = New Func(Of Object, Object)(AddressOf GenericMinPositionPlainSelectorCache(Of T).SelectorTarget.Select2)
            GenericMinPositionPlainSelectorCache(Of T).cachedSelector = 选择器
        End If
        Return CInt(CallByName(最小值(Of Object)(列表, 选择器), SlotHolder107.Invoke(9222, SlotHolder107.Slot01), CallType.Get))
    End Function

    ''' <summary>
    ''' Uses LINQ Min; an empty collection throws for value types and returns Nothing for reference
    ''' types.
    ''' </summary>
    Public Function 最小值(Of T)(V As ICollection(Of T)) As T
        Return V.Min()
    End Function

    Public Function 最小值(Of T)(V As ICollection, 比较目标 As Func(Of T, Object)) As T
        ' Mirror of 最大值: starting at Decimal.MaxValue with a strict less-than keeps the first of
        ' equal minima, so 5, 2, 2 selects the first 2. An empty collection returns the default of
        ' T.
        Dim 当前最小 As Decimal = Decimal.MaxValue
        Dim 结果 As T
        结果 = Nothing
        For Each 项 As Object In V
            Dim 值 As Decimal = CDec(比较目标(CType(项, T)).ToString)
            If 值 < 当前最小 Then
                结果 = CType(项, T)
                当前最小 = 值
            End If
        Next
        Return 结果
    End Function

    ''' <summary>
    ''' Sums each element's text converted by CDec and divides by Count in Decimal arithmetic, so 1,
    ''' 2, 4 gives 7 / 3, about 2.3333. An empty collection divides by zero and throws
    ''' DivideByZeroException.
    ''' </summary>
    Public Function 平均值(Of T)(V As ICollection(Of T)) As Decimal
        Dim 总和 As Decimal
        总和 = 0
        For Each 项 As T In V
            总和 = 总和 + CDec(项.ToString)
        Next
        Return 总和 / V.Count
    End Function

    ''' <summary>
    ''' Items are cast to T and passed through the selector before conversion, and Count comes from
    ''' the non-generic collection.
    ''' </summary>
    Public Function 平均值(Of T)(V As ICollection, 计算目标 As Func(Of T, Object)) As Decimal
        Dim 总和 As Decimal
        总和 = 0
        For Each 项 As Object In V
            总和 = 总和 + CDec(计算目标(CType(项, T)).ToString)
        Next
        Return 总和 / V.Count
    End Function

    Public Function 求和(Of T)(V As ICollection(Of T)) As Decimal
        ' A Nothing collection yields 0 instead of throwing.
        If V Is Nothing Then
            Return 0
        End If
        Dim 总和 As Decimal = 0
        For Each 项 As T In V
            ' Null elements are skipped; for value types this check is always true, so every
            ' element is added.
            If 项 IsNot Nothing Then
                总和 = 总和 + CDec(项.ToString)
            End If
        Next
        Return 总和
    End Function

    Public Function 求和(Of T)(V As ICollection(Of T), 计算目标 As Func(Of T, Decimal)) As Decimal
        If V Is Nothing Then
            Return 0
        End If
        Dim 总和 As Decimal = 0
        For Each 项 As T In V
            ' The selector is checked inside the loop, so a Nothing selector skips every element
            ' and the result is 0.
            If 项 IsNot Nothing AndAlso 计算目标 IsNot Nothing Then
                总和 = 总和 + 计算目标(项)
            End If
        Next
        Return 总和
    End Function

    ''' <summary>
    ''' Each integral overload passes the number straight to RmbAmountConverter, whose
    ''' ToUppercaseRmb operation produces the text.
    ''' </summary>
    Public Function 人民币大写金额字符串(数字金额 As Short) As String
        Return RmbAmountConverter.Invoke(数字金额, RmbAmountConverter.ToUppercaseRmb)
    End Function

    Public Function 人民币大写金额字符串(数字金额 As Integer) As String
        Return RmbAmountConverter.Invoke(数字金额, RmbAmountConverter.ToUppercaseRmb)
    End Function

    Public Function 人民币大写金额字符串(数字金额 As Long) As String
        Return RmbAmountConverter.Invoke(数字金额, RmbAmountConverter.ToUppercaseRmb)
    End Function

    Public Function 人民币大写金额字符串(数字金额 As UShort) As String
        Return RmbAmountConverter.Invoke(数字金额, RmbAmountConverter.ToUppercaseRmb)
    End Function

    Public Function 人民币大写金额字符串(数字金额 As UInteger) As String
        Return RmbAmountConverter.Invoke(数字金额, RmbAmountConverter.ToUppercaseRmb)
    End Function

    Public Function 人民币大写金额字符串(数字金额 As ULong) As String
        Return RmbAmountConverter.Invoke(数字金额, RmbAmountConverter.ToUppercaseRmb)
    End Function

    Public Function 人民币大写金额字符串(数字金额 As Decimal) As String
        Return RmbAmountConverter.Invoke(数字金额, RmbAmountConverter.ToUppercaseRmb)
    End Function

    Public Function 人民币大写金额字符串(数字金额 As Single) As String
        ' Single and Double values are widened with CDec first; NaN, infinities or magnitudes
        ' beyond Decimal's range throw OverflowException at that step.
        Return RmbAmountConverter.Invoke(CDec(数字金额), RmbAmountConverter.ToUppercaseRmb)
    End Function

    Public Function 人民币大写金额字符串(数字金额 As Double) As String
        Return RmbAmountConverter.Invoke(CDec(数字金额), RmbAmountConverter.ToUppercaseRmb)
    End Function

End Module
End Namespace
