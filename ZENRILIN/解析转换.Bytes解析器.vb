' Provides pinyin-based character lookup, random Chinese character and letter generation, and a
' descriptor for one byte-parsing step. The pinyin functions load the shared PinyinTable on first
' use through IsLoaded and LoadPinyinTable, then copy matching keys into a list. Each function
' catches every exception and returns Nothing, and it also returns Nothing when the result is
' empty. Bytes解析器 holds a byte range, a parse delegate, a trigger predicate, a result type, an
' order number and two attached collections. Bytes解析包 keeps a list of these descriptors and can
' build one from an IBytes解析器.
Imports ZENRILIN.神扩展
Imports ZENRILIN.神扩展.DORVAZO

Namespace ZENRILIN
Partial Public Class 解析转换
	Partial Public Class 字符与拼音

		''' <summary>
		''' 获取一个指定拼音中所有字符组成的列表
		''' </summary>
		''' <param name="拼音"></param>
		''' <param name="包含拼音长度">可选<b>包含拼音长度</b>，0表示全部包含，其他数字表示包含从0位开始到指定长度的拼音</param>
		''' <returns></returns>
		<System.ComponentModel.Description("获取包含拼音的字符列表。可选<b>包含拼音长度</b>，0表示全部包含，其他数字表示包含从0位开始到指定长度的拼音。")> _
		Public Shared Function 获取包含拼音的字符列表(ByVal 拼音 As String, Optional ByVal 包含拼音长度 As Short = 0) As List(Of String)
			Try
				Dim 拼音文本 As String
				Dim 结果 As List(Of String)
				If 拼音 Is Nothing Then Return Nothing
				If IsLoaded = False Then LoadPinyinTable()
				拼音文本 = 拼音.简化半角().ToLower()
				If 拼音文本.Length = 0 Then Return Nothing
				结果 = New List(Of String)
				' A value of 0 matches with the whole text, a negative value throws, and a
				' positive value cuts the text down first.
				Select Case 包含拼音长度
					Case 0
						' This is a substring match on the readings, not a prefix match, so "an"
						' also picks up characters read "huan".
						Dim fa = PinyinTable.提取键值(Function(x) x.值.Any(Function(p) p.Contains(拼音文本)))
						If fa Is Nothing Then Return Nothing
						fa.遍历(Sub(x) 结果.添加(x.键名称, False))
					Case Is < 0
						' This exception is caught below, so the caller receives Nothing rather
						' than an error.
						Throw New Exception("Bytes解析包.变量定义发生参数冲突")
					Case Else
						拼音文本 = If(包含拼音长度 >= 拼音文本.Length, 拼音文本, 拼音文本.Substring(0, 包含拼音长度))
						Dim fa = PinyinTable.提取键值(Function(x) x.值.Any(Function(p) p.Contains(拼音文本)))
						If fa Is Nothing Then Return Nothing
						fa.遍历(Sub(x) 结果.添加(x.键名称, False))
				End Select
				Return If(结果.Count = 0, Nothing, 结果)
			Catch ex As Exception
				Return Nothing
			End Try
		End Function
		''' <summary>
		''' 获取指定数量的随机汉字
		''' </summary>
		''' <param name="数量"></param>
		''' <returns></returns>
		Public Shared Function 获取指定数量的随机汉字(ByVal 数量 As UInt32) As String
			Try
				If 数量 = 0 Then Return Nothing
				If IsLoaded = False Then LoadPinyinTable()
				Dim 列表 As New List(Of String)
				' Picks 数量 entries from the table's key list; the keys are joined at the end with
				' no separator.
				Dim 提取结果 = PinyinTable.键值列表.随机提取(数量, False)
				If 提取结果 Is Nothing Then
					Return Nothing
				Else
					提取结果.遍历(Sub(x) 列表.添加(x.键名称, False))
				End If
				Return If(列表.Count = 0, Nothing, Join(列表.ToArray(), ""))
			Catch ex As Exception
				Return Nothing
			End Try
		End Function
		''' <summary>
		''' 获取指定数量的随机英文字母
		''' </summary>
		''' <param name="数量"></param>
		''' <returns></returns>
		Public Shared Function 获取指定数量的随机英文字母(ByVal 数量 As UInt32) As String
			Try
				If 数量 = 0 Then Return Nothing

				Dim 字母 As String = "abcdefghijklmnopqrstuvwxyz"
				' The seed is the millisecond component of the current time, a value from 0 to
				' 999.
				Dim 随机数 As New Random(Now.Millisecond)
				Dim 列表 As New List(Of String)
				' 数量 is at least 1 here, so 最大 is never negative; counts above Integer.MaxValue +
				' 1 overflow CInt and end in the catch.
				Dim 最大 As Integer = CInt(数量 - 1)
				For 序号 As Integer = 0 To 最大
					列表.Add(字母.Substring(随机数.Next(0, 字母.Length), 1))
				Next
				If 列表.Count = 0 Then Return Nothing
				Return String.Concat(列表.ToArray())
			Catch ex As Exception
				Return Nothing
			End Try
		End Function


	End Class


	<Serializable()>
	Public Class Bytes解析器
		Friend _原始字节 As Byte()
		Friend _解析方法 As Func(Of Byte(), Object)
		Friend _解析结果 As Object
		Friend _字节长度 As Integer
		Friend _字节起始位 As Integer
		Friend _名称 As String
		Friend _触发条件 As Func(Of Byte(), Boolean)
		Friend _返回类型 As Type
		Friend _顺序号 As UInteger
		Friend _字典 As New DORVAZO.TripleEntryCollection(Of Object, Object, Boolean)
		Friend _附加数据 As New DORVAZO.IniDictionary(Of Object)

		Public ReadOnly Property 附加数据() As DORVAZO.IniDictionary(Of Object)
			Get
				Return _附加数据
			End Get
		End Property

		Public Property 顺序号() As UInteger
			Get
				Return _顺序号
			End Get
			Set
				_顺序号 = Value
			End Set
		End Property

		Public ReadOnly Property 字典() As DORVAZO.TripleEntryCollection(Of Object, Object, Boolean)
			Get
				Return _字典
			End Get
		End Property

		''' <summary>
		''' The key is looked up in 字典 and its 值 is returned; 字典包含键名称 tests for the key.
		''' </summary>
		Default Public ReadOnly Property 字典项(ByVal 键名称 As String) As Object
			Get
				Return _字典(键名称).值
			End Get
		End Property

		Public ReadOnly Property 字典包含键名称(ByVal 键名称 As String) As Boolean
			Get
				Return _字典.包含(键名称)
			End Get
		End Property

		Public ReadOnly Property 返回类型() As Type
			Get
				Return _返回类型
			End Get
		End Property

		Public ReadOnly Property 名称() As String
			Get
				Return _名称
			End Get
		End Property

		Public ReadOnly Property 字节起始位() As Integer
			Get
				Return _字节起始位
			End Get
		End Property

		Public ReadOnly Property 字节长度() As Integer
			Get
				Return _字节长度
			End Get
		End Property

		Public ReadOnly Property 原始字节() As Byte()
			Get
				Return _原始字节
			End Get
		End Property

		Public ReadOnly Property 解析方法() As Func(Of Byte(), Object)
			Get
				Return _解析方法
			End Get
		End Property

		Public ReadOnly Property 解析结果() As Object
			Get
				Return _解析结果
			End Get
		End Property

		Public ReadOnly Property 触发条件() As Func(Of Byte(), Boolean)
			Get
				Return _触发条件
			End Get
		End Property

		Public Overrides Function ToString() As String
			Return 消息拼接("Bytes解析器", _名称, 解析结果)
		End Function
	End Class
	<Serializable()>
	Partial Public Class Bytes解析包

		''' <summary>
		''' Holds the parser descriptors owned by this package.
		''' </summary>
		Private ReadOnly _parsers As List(Of Bytes解析器) = New List(Of Bytes解析器)

		Private Function 从接口创建解析器(ByVal Im As IBytes解析器) As Bytes解析器
			Try
				' 解析 and 触发条件 are bound as delegates to Im's instance, so later calls run on that
				' object; a null Im or any failing member read returns Nothing.
				Return New Bytes解析器 With {._名称 = Im.名称, ._字节起始位 = Im.字节起始位, ._字节长度 = Im.字节长度, ._解析方法 = AddressOf Im.解析, ._触发条件 = AddressOf Im.触发条件, ._返回类型 = Im.返回类型, ._字典 = Im.字典, ._顺序号 = Im.顺序号, ._附加数据 = Im.附加数据}
			Catch ex As Exception
				Return Nothing
			End Try
		End Function

	End Class

End Class


End Namespace
