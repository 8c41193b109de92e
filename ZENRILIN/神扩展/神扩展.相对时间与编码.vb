' Bundles unrelated extension helpers: reordering a list item, ListView and DataGridView tweaks,
' reading integer or byte bits as a Single, testing predicates over a collection, encoding and
' clock-relative shortcuts, guarded DLL object creation, and substring frequency tables. The
' members work independently of each other. The only module-level state touched here is
' _controlPens, a list of control and pen pairs that 所有TextBox显示为下划线 updates.
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Windows.Forms

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

	''' <summary>
	''' 移动列表项
	''' </summary>
	''' <typeparam name="T"></typeparam>
	''' <param name="IC"></param>
	''' <param name="要移动的项"></param>
	''' <param name="新位置">要移动项的新位置</param>
	''' <returns></returns>
	<Extension()> Public Function 移动项位置(Of T)(ByVal IC As List(Of T), 要移动的项 As T, ByVal 新位置 As UInt32) As T
		Dim 升序 As Boolean = True
		Dim 原位置 As Int32 = -1
		' Locates the first element whose Equals matches the target, so with duplicates only the
		' earliest occurrence moves.
		For i = 0 To IC.Count - 1
			Dim v As T = IC(i)
			If (v.Equals(要移动的项)) Then
				原位置 = i
				Exit For
			End If
		Next
		' A missing item or one already at 新位置 leaves the list untouched, and the item is returned
		' in every case.
		If (原位置 = -1) Then
			Return 要移动的项
		ElseIf (原位置 = 新位置) Then
			Return 要移动的项
		Else
			Select Case (原位置 > 新位置)

				Case True

					' VB evaluates the comparisons left to right, as (原位置 > 新位置) = 升序. Inside Case
					' True that is True = True, so this block always runs.
					If (原位置 > 新位置 = 升序) Then
						' Bubbles the item toward the front one swap at a time. For [a,b,c,d],
						' moving d to 1 swaps at i=3 to get a,b,d,c, then at i=2 to get a,d,b,c.
						For i As Integer = 原位置 To CInt(新位置 + 1) Step -1
							交换(IC(i), IC(i - 1))
						Next
					End If

				Case Else

					' Bubbles the item toward the back. For [a,b,c,d], moving a to 2 swaps at i=0
					' to get b,a,c,d, then at i=1 to get b,c,a,d. 新位置 must be below Count, or IC(i
					' + 1) indexes past the end.
					For i As Integer = 原位置 To CInt(新位置 - 1)
						交换(IC(i), IC(i + 1))
					Next
			End Select
			Return 要移动的项
		End If
	End Function

	''' <summary>
	''' Callers pass list indexer values ByRef, so VB copies them into temporaries and writes them
	''' back through the indexer after the call. That write-back is what actually changes the list.
	''' </summary>
	Private Sub 交换(Of T)(ByRef 甲 As T, ByRef 乙 As T)
		Dim 临时 As T = 乙
		乙 = 甲
		甲 = 临时
	End Sub


	''' <summary>
	''' 获取列表视图中的第一个选定项, 没有选定项时返回Nothing
	''' </summary>
	<Extension()>
	Public Function 选定项(ByVal Lv As ListView) As ListViewItem
		Dim 项 As ListViewItem = Nothing
		If Lv.SelectedItems.Count <> 0 Then
			项 = Lv.SelectedItems.Item(0)
		End If
		Return 项
	End Function


	''' <summary> 控制是否启用[点击复选框时触发CelValueChanged事件] 【调用时尽量紧靠EndEdit后执行】 </summary>
	<Extension()>
	Public Sub 点击复选框时触发CelValueChanged事件(DGV As DataGridView, Optional 启用触发 As Boolean = True)

		If (启用触发 = True) Then
			' 移除事件，避免重复注册
			RemoveHandler DGV.CellContentClick, AddressOf DataGridView_CellContentClick
			' Removing before adding keeps exactly one registration when this is called repeatedly
			' with 启用触发 True. The handler is a module method, so each AddressOf refers to the same
			' target.
			AddHandler DGV.CellContentClick, AddressOf DataGridView_CellContentClick
		Else
			RemoveHandler DGV.CellContentClick, AddressOf DataGridView_CellContentClick
		End If

	End Sub
	Private Sub DataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs)
		With CType(sender, DataGridView)
			' Commits the pending checkbox edit during the click itself, so CellValueChanged fires
			' right away instead of waiting until the cell loses focus.
			.CommitEdit(DataGridViewDataErrorContexts.CurrentCellChange)
		End With
	End Sub


	''' <summary>
	''' 将整数转换成IEEE745浮点数
	''' </summary>
	''' <param name="N">要转换的整数</param>
	<Extension()>
	Public Function 转IEEE745浮点数(ByVal N As Integer) As Single
		' Reinterprets the integer's bits rather than converting its value. For example,
		' &H3F800000 gives 1.0 and not 1065353216.0.
		Return BitConverter.ToSingle(BitConverter.GetBytes(N), 0) '将整数转换成单精度浮点数.
	End Function
	''' <summary>
	''' 将字节组转换成单精度浮点数
	''' </summary>
	''' <param name="N">要转换的字节组</param>
	<Extension()>
	Public Function 转IEEE745浮点数(ByVal N As Byte()) As Single
		' Reads the first four bytes in the machine's byte order. An array shorter than four bytes
		' makes BitConverter throw.
		Return BitConverter.ToSingle(N, 0) '将字节组转换成单精度浮点数.
	End Function

	''' <summary>
	''' 检查列表中的所有条目是否与指定的标准匹配
	''' </summary>
	''' <typeparam name="T"></typeparam>
	''' <param name="IC">要检查的集合.</param>
	''' <param name="判断依据">标准的方法.</param>
	''' <returns></returns>
	<Extension()>
	Public Function 满足所有条件(Of T)(ByVal IC As System.Collections.Generic.ICollection(Of T), ByVal ParamArray 判断依据 As Func(Of T, Boolean)()) As Boolean
		' Stops at the first element that fails any predicate. An empty collection, or no
		' predicates at all, returns True.
		For i = 0 To 判断依据.Length - 1
			' Every condition is tested against every element.
			For Each 项 As T In IC
				If (判断依据(i).Invoke(项) = False) Then
					Return False
				End If
			Next
		Next
		Return True
	End Function


	''' <summary> UTF32编码</summary>
	Public ReadOnly Property UTF32_编码 As Encoding
		Get
			Return Encoding.UTF32
		End Get
	End Property
	''' <summary> UTF8编码</summary>
	Public ReadOnly Property UTF8_编码 As Encoding
		Get
			Return Encoding.UTF8
		End Get
	End Property

	''' <summary> UTF7编码</summary>
	Public ReadOnly Property UTF7_编码 As Encoding
		Get
			Return Encoding.UTF7
		End Get
	End Property
	''' <summary> ASCII编码</summary>
	Public ReadOnly Property ASCII_编码 As Encoding
		Get
			Return Encoding.ASCII
		End Get
	End Property
	''' <summary> Unicode编码 </summary>
	Public ReadOnly Property UNICODE_编码 As Encoding
		Get
			Return Encoding.Unicode
		End Get
	End Property

	''' <summary> 默认编码 </summary>
	Public ReadOnly Property 默认_编码 As Encoding
		Get
			' Encoding.Default depends on the runtime and system settings, so the same bytes may
			' decode differently on another machine.
			Return Encoding.Default
		End Get
	End Property
	Public ReadOnly Property GB2312_编码 As Encoding
		Get
			' Looks up code page 936 on every read, and a runtime without that code page available
			' throws here.
			Return Encoding.GetEncoding(936)
		End Get
	End Property


	''' <summary>获取一分钟前的时间</summary>
	Public Function 一分钟前() As DateTime
		' Now is local time, and each of these functions reads the clock again, so two calls never
		' share one instant.
		Return Now.AddMinutes(-1)
	End Function
	''' <summary>获取一小时前的时间</summary>
	Public Function 一小时前() As DateTime
		Return Now.AddHours(-1)
	End Function
	''' <summary>获取一天前的时间</summary>
	Public Function 一天前() As DateTime
		Return Now.AddDays(-1)
	End Function
	''' <summary>获取一个月前的时间</summary>
	Public Function 一个月前() As DateTime
		' AddMonths clamps the day to the target month's length, so March 31 gives the last day of
		' February.
		Return Now.AddMonths(-1)
	End Function
	''' <summary>获取一年前的时间</summary>
	Public Function 一年前() As DateTime
		Return Now.AddYears(-1)
	End Function

	''' <summary>获取一分钟后的时间</summary>
	Public Function 一分钟后() As DateTime
		Return Now.AddMinutes(1)
	End Function
	''' <summary>获取一小时后的时间</summary>
	Public Function 一小时后() As DateTime
		Return Now.AddHours(1)
	End Function
	''' <summary>获取一天后的时间</summary>
	Public Function 一天后() As DateTime
		Return Now.AddDays(1)
	End Function
	''' <summary>获取一个月后的时间</summary>
	Public Function 一个月后() As DateTime
		Return Now.AddMonths(1)
	End Function
	''' <summary>获取一年后的时间</summary>
	Public Function 一年后() As DateTime
		Return Now.AddYears(1)
	End Function


	''' <summary>获取十秒前的时间</summary>
	Public Function 十秒前() As DateTime
		Return Now.AddSeconds(-10)
	End Function
	''' <summary>获取十秒后的时间</summary>
	Public Function 十秒后() As DateTime
		Return Now.AddSeconds(10)
	End Function

	''' <summary>获取五分钟前的时间</summary>
	Public Function 五分钟前() As DateTime
		Return Now.AddMinutes(-5)
	End Function
	''' <summary>获取五分钟后的时间</summary>
	Public Function 五分钟后() As DateTime
		Return Now.AddMinutes(5)
	End Function

	''' <summary>获取十分钟前的时间</summary>
	Public Function 十分钟前() As DateTime
		Return Now.AddMinutes(-10)
	End Function
	''' <summary>获取十分钟后的时间</summary>
	Public Function 十分钟后() As DateTime
		Return Now.AddMinutes(10)
	End Function


	''' <summary>
	''' 从动态链接库创建指定类型对象
	''' <param name="DLL文件路径">包含类库的DLL文件路径.</param>
	''' <param name="类全名">类的完全限定名称(包含命名空间).必须区分大小写.</param>
	''' </summary>
	Public Function 从Dll创建对象(Of T)(ByVal DLL文件路径 As String, ByVal 类全名 As String) As T
		Try
			' Any exception becomes Nothing. For a value type T, that means T's default value
			' rather than a null.
			Return 反射.从Dll创建对象(Of T)(DLL文件路径, 类全名)
		Catch ex As Exception
			Return Nothing
		End Try
	End Function
	''' <summary>
	''' 从动态链接库创建指定类型对象
	''' <param name="DLL文件">包含类库的DLL文件.</param>
	''' <param name="类全名">类的完全限定名称(包含命名空间).必须区分大小写.</param>
	''' </summary>
	Public Function 从Dll创建对象(Of T)(ByVal DLL文件 As Byte(), ByVal 类全名 As String) As T
		Try
			Return 反射.从Dll创建对象(Of T)(DLL文件, 类全名)
		Catch ex As Exception
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' 提取重复元素
	''' </summary>
	Public Function 提取重复元素(ByVal 源字符串 As String) As DORVAZO.IniDictionary(Of Int32)
		Dim 结果 As New DORVAZO.IniDictionary(Of Int32)

		' A string of length 0 or 1 skips the loop and gives an empty result.
		For i = 0 To 源字符串.Length - 2 '排除了最后一个字符
			Dim c As String = 源字符串.Substring(i, 1)
			' A character already stored skips its separate count. Keys are substrings and values
			' are their counts from 统计出现次数.
			If (结果.包含(c) = False) Then
				Dim num_c As Int32 = c.统计出现次数(源字符串, True)

				If (num_c > 1) Then
					结果.添加或设置(c, num_c)
				End If
			End If


			' For each start i, j grows so Substring(i, j) extends up to the whole suffix. In
			' "abab" at i=0 the candidates are a, ab, aba, abab, and 添加或设置 overwrites any key seen
			' before.
			For j = 0 To 源字符串.Length - i '从当前字符开始, 逐位加长组合, 直到字符串末尾
				Dim s As String = 源字符串.Substring(i, j)

				Dim num_s As Int32 = s.统计出现次数(源字符串, True)
				If (num_s > 1) Then
					结果.添加或设置(s, num_s)
				End If

			Next
		Next

		Return 结果
	End Function

	''' <summary>
	''' 提取不重复元素
	''' </summary>
	Public Function 提取不重复元素(ByVal 源字符串 As String) As DORVAZO.IniDictionary(Of Int32)
		Dim 结果 As New DORVAZO.IniDictionary(Of Int32)

		For i = 0 To 源字符串.Length - 2 '排除了最后一个字符
			Dim c As String = 源字符串.Substring(i, 1)

			If (结果.包含(c) = False) Then
				Dim num_c As Int32 = c.统计出现次数(源字符串, True)


				' Keeps only substrings counted exactly once, the reverse of the test in 提取重复元素.
				If (num_c = 1) Then
					结果.添加或设置(c, num_c)
				End If
			End If

			For j = 0 To 源字符串.Length - i '从当前字符开始, 逐位加长组合, 直到字符串末尾
				Dim s As String = 源字符串.Substring(i, j)
				Dim num_s As Int32 = s.统计出现次数(源字符串, True)

				If (num_s = 1) Then
					结果.添加或设置(s, num_s)
				End If

			Next
		Next

		Return 结果
	End Function


	''' <summary>
	''' 设置为单列列表样式
	''' </summary>
	''' <param name="Lv"></param>
	<Extension()>
	Public Sub 设置为单列列表样式(ByVal Lv As ListView)
		Lv.View = View.Details '可以多列排列，左对齐，带列标标题
		Lv.ShowItemToolTips = True
		Lv.MultiSelect = False '禁止选择多个项
		Lv.HeaderStyle = ColumnHeaderStyle.None
		' Expects column 0 to already exist, or the resize call throws.
		Lv.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.HeaderSize)
	End Sub

	''' <summary> 所有TextBox显示为下划线 </summary>
	<Extension()>
	Public Sub 所有TextBox显示为下划线(ByVal 控件 As Control, 下划线 As Pen, Optional ByVal 包括所有子容器 As Boolean = True)
		' Removing and then re-adding the handlers keeps one Paint and one Disposed registration
		' per control across repeated calls.
		RemoveHandler 控件.Paint, AddressOf OnControlPaint
		RemoveHandler 控件.Disposed, AddressOf OnControlDestroyed
		AddHandler 控件.Paint, AddressOf OnControlPaint
		AddHandler 控件.Disposed, AddressOf OnControlDestroyed

		' Matches entries by reference on 值. When 存在 returns True for the match, only its pen is
		' replaced, so no duplicate pair is added.
		Dim 已有 As DORVAZO.键值II(Of Control, Pen) = 其中一个(Of DORVAZO.键值II(Of Control, Pen))(_controlPens, Function(x) x.值 Is 控件)
		If (存在(Of DORVAZO.键值II(Of Control, Pen))(已有)) Then
			已有.值2 = 下划线
		Else
			_controlPens.添加(控件, 下划线)
		End If

		' The call to 移除 targets entries whose 值2 is Nothing, and it runs in a Try that discards
		' any exception so the refresh below still happens.
		Try
			移除(Of DORVAZO.键值II(Of Control, Pen))(_controlPens, Function(x) x.值2 Is Nothing)
		Catch ex As Exception
		End Try

		控件.Refresh()
		' AttachPenPaint receives the control and pen only when 包括所有子容器 is True.
		If (包括所有子容器 = True) Then
			AttachPenPaint(控件, 下划线)
		End If
	End Sub

End Module
End Namespace
