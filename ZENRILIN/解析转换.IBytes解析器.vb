' Appends characters given as hexadecimal text to a list, and declares a byte-parser contract: a
' named byte offset and length, a declared result type, a parse method, and a yes/no test on the
' full received data.
Imports ZENRILIN.神扩展
Imports ZENRILIN.转换扩展.转换
Imports ZENRILIN.解析转换.解析

Imports System.Xml.Serialization
Imports System.Collections.Generic


Namespace ZENRILIN
Partial Public Class 解析转换

    Partial Friend NotInheritable Class CharBuffer
        Public Chars As List(Of Char)

        Friend Sub AppendChars(ByVal x As String)
            ' Null, empty or whitespace-only text adds nothing.
            If x Is Nothing OrElse x.Trim().Length = 0 Then Return
            ' Text is read as base 16, so "41" becomes 65 and appends 'A'; text that is not
            ' hexadecimal raises a format error.
            Chars.Add(Convert.ToChar(Convert.ToInt32(x, 16)))
        End Sub
    End Class

    #Region "IBytes解析器"
    Public Interface IBytes解析器
        ReadOnly Property 附加数据 As DORVAZO.IniDictionary(Of Object)

        ReadOnly Property 字典 As DORVAZO.TripleEntryCollection(Of Object, Object, Boolean)

        ReadOnly Property 返回类型 As Type

        ReadOnly Property 名称 As String

        ReadOnly Property 字节起始位 As Integer

        ReadOnly Property 字节长度 As Integer

        Function 解析(ByVal 传入数据 As Byte()) As Object

        Function 触发条件(ByVal 接收的完整数据() As Byte) As Boolean

        ''' <summary>赋值顺序号，控制返回时候的顺序</summary>
        Property 顺序号 As UInt32 '赋值顺序号，控制返回时候的顺序
    End Interface
    #End Region

End Class
End Namespace
