' Keeps the parser collection in _parsers, letting callers look up or remove a Bytes解析器 by its 名称,
' remove a given instance, or empty the list; 解析器列表 returns that same list, so edits through it
' change what these members search.
Imports ZENRILIN.神扩展

Namespace ZENRILIN
Partial Public Class 解析转换

	Partial Class Bytes解析包

#Region "成员"
#End Region

#Region "操作"
		''' <summary>
		''' 按解析器名称获取解析器
		''' </summary>
		''' <param name="解析器名称">解析器名称</param>
		Public ReadOnly Property 获取解析器(解析器名称 As String) As Bytes解析器
			Get
				Dim Item As Bytes解析器 = Nothing
				Dim item2 As Bytes解析器 = Nothing

				item2 = _parsers.其中一个(Function(y) y.名称 = 解析器名称)
				Item = item2
				Return Item
			End Get
		End Property
		''' <summary>
		''' 获取数据解析器的集合
		''' </summary>
		Public ReadOnly Property 解析器列表 As List(Of Bytes解析器)
			Get
				Return _parsers
			End Get
		End Property

		''' <summary>
		''' 按解析器名称删除解析器
		''' </summary>
		''' <param name="解析器名称">解析器名称</param>
		Public Sub 删除解析器(解析器名称 As String)
			Dim item As Bytes解析器 = _parsers.其中一个(Function(y) y.名称 = 解析器名称)
			' A Nothing result is skipped, so Remove only receives a parser that was found.
			If item Is Nothing Then Return
			_parsers.Remove(item)
		End Sub
		''' <summary>
		''' 删除解析器
		''' </summary>
		''' <param name="解析器">要删除的数据解析器</param>
		Public Sub 删除解析器(解析器 As Bytes解析器)
			' If the parser is not in the list, List.Remove changes nothing.
			_parsers.Remove(解析器)
		End Sub
		''' <summary>
		''' 清空所有解析器
		''' </summary>
		Public Sub 清空解析器()
			_parsers.Clear()
		End Sub
#End Region

	End Class

End Class
End Namespace
