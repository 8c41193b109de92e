' A grab bag of extension helpers: yes/no text for Booleans, ListView grouping, lazy creation,
' character-overlap scoring, array and byte concatenation, recursive TreeNode search, type-name
' checks and string wrapping. The main piece is 输出字符串, where every numeric overload converts to
' Integer and calls the Integer version. That version either indexes into the given strings or,
' when all of them contain "%", hands off to 按格式输出字符串. 递归提取 relies on the private 循环添加 to walk the
' tree.
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
	<Extension()> Public Function 是或否(ByVal B As Boolean) As String
		If B Then
			Return "是"
		Else
			Return "否"
		End If
	End Function
	''' <summary>
	''' Does nothing if the item or its ListView is missing. Otherwise it reuses a group whose
	''' Header equals 组名称, or creates one and adds it to the ListView, so repeated calls with one
	''' name share a single group.
	''' </summary>
	<Extension()> Public Sub 设置分组(ByVal LvItm As ListViewItem, ByVal 组名称 As String)
		If 不存在(LvItm) Then
			Exit Sub
		End If
		If 不存在(LvItm.ListView) Then
			Exit Sub
		End If
		Dim Gp As ListViewGroup = 其中一个(Of ListViewGroup)(LvItm.ListView.Groups, Function(L) L.Header = 组名称)
		If 不存在(Gp) Then
			Gp = New ListViewGroup With {
			.Header = 组名称}
			LvItm.ListView.Groups.Add(Gp)
		End If
		LvItm.Group = Gp
	End Sub
	''' <summary>
	''' The result is inverted from what might be expected: False means Obj was Nothing and a new T
	''' was just built from 参数, and True means an instance already existed and was left alone.
	''' </summary>
	<Extension()> Public Function 不存在时创建新的实例(Of T)(ByRef Obj As Object, ParamArray 参数() As Object) As Boolean
		If Obj Is Nothing Then
			Obj = Activator.CreateInstance(GetType(T), 参数)
			Return False
		Else
			Return True
		End If
	End Function
	<Extension()> Public Sub True时执行(ByVal Bl As Boolean, ByVal Act As Action)
		If Bl Then
			Call Act()
		End If
	End Sub
	<Extension()> Public Sub False时执行(ByVal Bl As Boolean, ByVal Act As Action)
		If Bl Then
		Else
			Call Act()
		End If
	End Sub
	''' <summary>
	''' Scores how many distinct characters of S1 also occur in S2, divided by the distinct count of
	''' S1, so the order of the arguments matters. For example, S1 "abca" and S2 "ax" give distinct
	''' sets {a,b,c} and {a,x}, one shared, so 1/3. A Nothing argument gives 0.
	''' </summary>
	<Extension()> Public Function 比较字符包含度(ByVal S1 As String, ByVal S2 As String) As Single
		If S1 Is Nothing Then
			Return 0
		End If
		If S2 Is Nothing Then
			Return 0
		End If
		Dim I_1 = 0
		Dim Ds1 As New List(Of String)
		Do Until I_1 >= S1.Length
			Dim Key = S1.Substring(I_1, 1)
			If Ds1.Contains(Key) Then
			Else
				Ds1.Add(Key)
			End If
			I_1 += 1
		Loop
		Dim I_2 = 0
		Dim Ds_2 As New List(Of String)
		Do Until I_2 >= S2.Length
			Dim Key = S2.Substring(I_2, 1)
			If Ds_2.Contains(Key) Then
			Else
				Ds_2.Add(Key)
			End If
			I_2 += 1
		Loop
		Dim I As Integer = 0
		For Each Itm In Ds1
			If Ds_2.Contains(Itm) Then
				I += 1
			End If
		Next
		Return I / Ds1.Count
	End Function
    <Extension()> Public Function 转List(Of T)(ByVal Obj() As T) As List(Of T)
        If Obj Is Nothing Then
            Return Nothing
        End If
        Dim RST As New List(Of T)
        Dim I1 = 0
        Do Until I1 > Obj.Length - 1
            RST.Add(Obj(I1))
            I1 += 1
        Loop
        Return RST
    End Function
	''' <summary>
	''' Matches are collected in pre-order: a node comes before its descendants and siblings keep
	''' their order. When nothing matches, the result is Nothing rather than an empty list.
	''' </summary>
	<Extension()> Public Function 递归提取(ByVal IC As TreeNodeCollection, ByVal 提取条件 As Func(Of TreeNode, Boolean)) As List(Of TreeNode)
		Dim RST As New List(Of TreeNode)
		循环添加(RST, IC, 提取条件)
		If RST.Count = 0 Then
			Return Nothing
		End If
		Return RST
	End Function
	''' <summary>
	''' Compares only the simple type name, without its namespace, ignoring case through ToLower.
	''' </summary>
	<Extension()> Public Function 类型(Of T As Class)(ByVal A As T, ByVal 类型名称 As String) As Boolean
		Return A.GetType.Name.ToLower = 类型名称.ToLower
	End Function
	<Extension()> Public Function 类型(ByVal A As Type, ByVal 类型名称 As String) As Boolean
		Return A.Name.ToLower = 类型名称.ToLower
	End Function
	<Extension()> Public Sub 不存在时添加(Of T)(ByVal Lst As List(Of T), ByVal 要添加的项 As T)
		If Lst.Contains(要添加的项) Then
			Exit Sub
		End If
		Lst.Add(要添加的项)
	End Sub
	Private Sub 循环添加(ByVal RST As List(Of TreeNode), ByVal IC As Object, ByVal 提取条件 As Func(Of TreeNode, Boolean))
		Dim I As IEnumerator
		Try
			I = IC.GetEnumerator
			Do Until I.MoveNext = False
				Dim L = CType(I.Current, TreeNode)
				If 提取条件(L) Then
					RST.Add(L)
				End If
				' The Integer count converts implicitly to Boolean, so any child nodes trigger a
				' recursive visit.
				If L.Nodes.Count Then
					循环添加(RST, L.Nodes, 提取条件)
				End If
			Loop
		Finally
			If TypeOf I Is IDisposable Then
				TryCast(I, IDisposable).Dispose()
			End If
		End Try
	End Sub
	''' <summary>
	''' In index mode, 2.输出字符串("a","b","c") gives "c", and an index outside 0..2 gives Nothing. The
	''' "%" test runs before the range checks, so in format mode any N, including a negative one,
	''' goes to the keyed lookup.
	''' </summary>
	<Extension()> Public Function 输出字符串(ByVal N As Integer, ByVal ParamArray 取值索引集() As String) As String
		If 取值索引集 Is Nothing Then
			Return Nothing
		End If
		If 取值索引集.Length = 0 Then
			Return Nothing
		End If
		If 每项都是(取值索引集, Function(L) L.Contains("%")) Then
			Return 按格式输出字符串(N, 取值索引集)
		End If
		If N < 0 Then
			Return Nothing
		End If
		If N > 取值索引集.Length - 1 Then
			Return Nothing
		End If
		Return 取值索引集(N)
	End Function
	<Extension()> Public Function 输出字符串(ByVal N As UInt16, ByVal ParamArray 取值索引集() As String) As String
		Return 输出字符串(CInt(N), 取值索引集)
	End Function
	<Extension()> Public Function 输出字符串(ByVal N As UInt32, ByVal ParamArray 取值索引集() As String) As String
		Return 输出字符串(CInt(N), 取值索引集)
	End Function
	''' <summary>
	''' CInt throws OverflowException for values outside the Integer range. The Double, Single and
	''' Decimal overloads round to the nearest integer, with ties going to the even value.
	''' </summary>
	<Extension()> Public Function 输出字符串(ByVal N As UInt64, ByVal ParamArray 取值索引集() As String) As String
		Return 输出字符串(CInt(N), 取值索引集)
	End Function
	<Extension()> Public Function 输出字符串(ByVal N As Int16, ByVal ParamArray 取值索引集() As String) As String
		Return 输出字符串(CInt(N), 取值索引集)
	End Function
	<Extension()> Public Function 输出字符串(ByVal N As Int64, ByVal ParamArray 取值索引集() As String) As String
		Return 输出字符串(CInt(N), 取值索引集)
	End Function
	<Extension()> Public Function 输出字符串(ByVal N As Double, ByVal ParamArray 取值索引集() As String) As String
		Return 输出字符串(CInt(N), 取值索引集)
	End Function
	<Extension()> Public Function 输出字符串(ByVal N As Single, ByVal ParamArray 取值索引集() As String) As String
		Return 输出字符串(CInt(N), 取值索引集)
	End Function
	<Extension()> Public Function 输出字符串(ByVal N As Decimal, ByVal ParamArray 取值索引集() As String) As String
		Return 输出字符串(CInt(N), 取值索引集)
	End Function
	''' <summary>
	''' An entry beginning with N followed by "%" wins, and one beginning with "%" is the fallback.
	''' The text after the first "%" is returned. With "0%off","1%on","%other", N=1 gives "on" and
	''' N=3 gives "other".
	''' </summary>
	Private Function 按格式输出字符串(ByVal N As Integer, ByVal ParamArray 取值索引集() As String) As String
		Dim Nme = 其中一个(Of String)(CType(取值索引集, ICollection(Of String)), Function(L) L.StartsWith(N & "%"))
		Dim N1 = 其中一个(Of String)(CType(取值索引集, ICollection(Of String)), Function(L) L.StartsWith("%"))
		If Nme Is Nothing Then
			If N1 Is Nothing Then
				Return Nothing
			End If
			Return N1.Substring(N1.IndexOf("%") + 1)
		End If
		Return Nme.Substring(Nme.IndexOf("%") + 1)
	End Function
	''' <summary>
	''' Stops at the first failing item and returns True for an empty collection.
	''' </summary>
	<Extension()> Public Function 每项都是(Of T)(ByVal 集合 As ICollection(Of T), ByVal 判断条件 As Func(Of T, Boolean)) As Boolean
		Using I = 集合.GetEnumerator
			Do Until I.MoveNext = False
				If 判断条件(I.Current) Then
				Else
					Return False
				End If
			Loop
		End Using
		Return True
	End Function
	<Extension()> Public Function 合并(ByVal Bts() As Byte, ByVal Bts2() As Byte) As Byte()
		Dim Bts1 As New List(Of Byte)
		Bts1.AddRange(Bts)
		If 不存在(Bts2) Then
		Else
			Bts1.AddRange(Bts2)
		End If
		Return Bts1.ToArray
	End Function
	<Extension()> Public Function 前后(ByVal S As String, ByVal 前面追加 As String, ByVal 后面追加 As String) As String
		Return String.Format("{0}{1}{2}", 前面追加, S, 后面追加)
	End Function
	''' <summary>
	''' Only the first two characters are used, as prefix and suffix. "()" turns "x" into "(x)", "["
	''' gives "[x", and any further characters are ignored.
	''' </summary>
	<Extension()> Public Function 前后(ByVal S As String, ByVal 前后两字符 As String) As String
		If 不存在(前后两字符) Then
			Return S
		End If
		Dim 前 = If(前后两字符.Length < 1, "", 前后两字符.Substring(0, 1))
		Dim 后 = If(前后两字符.Length < 2, "", 前后两字符.Substring(1, 1))
		Return String.Format("{0}{1}{2}", 前, S, 后)
	End Function
End Module
End Namespace
