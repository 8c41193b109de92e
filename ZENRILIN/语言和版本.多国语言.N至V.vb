' Supplies named, read-only presets of the 多国语言 structure, each pairing a numeric identifier
' string with an English language name, and defines the serializable 主版本 structure. 主版本 exposes
' its three Friend fields through read-only properties, prints itself as name followed by
' identifier in parentheses, and can be built from text through an implicit conversion. That
' conversion delegates to 从标识或名称获取, which scans the structure's properties by reflection and
' returns the first item whose name or identifier matches the input case-insensitively, falling
' back to the default value.
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.ComponentModel
Imports ZENRILIN
Imports System.Reflection

Namespace ZENRILIN
Partial Public Class 语言和版本

    ' 摘要:
    '     结构 多国语言。
        ' <summary>
        ' 结构 多国语言。
        ' </summary>
    Partial Public Structure 多国语言

        ''' <summary>
        ''' 设置 挪威博克马尔文。
        ''' </summary>
        Public Shared ReadOnly Property 挪威博克马尔文 As 多国语言
            Get
                ' Each preset getter builds a new value on every read with an object initializer,
                ' so callers share no state, and only the identifier and name are set.
                Return New 多国语言 With {._标识1 = "437", ._名称1 = "Norwegian Bokmål"}
            End Get
        End Property

        ''' <summary>
        ''' 设置 荷兰文_比利时。
        ''' </summary>
        Public Shared ReadOnly Property 荷兰文_比利时 As 多国语言
            Get
                Return New 多国语言 With {._标识1 = "310", ._名称1 = "Dutch (Belgium)"}
            End Get
        End Property

        ''' <summary>
        ''' 设置 荷兰文_荷兰。
        ''' </summary>
        Public Shared ReadOnly Property 荷兰文_荷兰 As 多国语言
            Get
                Return New 多国语言 With {._标识1 = "413", ._名称1 = "Dutch (Netherlands)"}
            End Get
        End Property

        ''' <summary>
        ''' 设置 波兰文。
        ''' </summary>
        Public Shared ReadOnly Property 波兰文 As 多国语言
            Get
                Return New 多国语言 With {._标识1 = "415", ._名称1 = "Polish"}
            End Get
        End Property

        ''' <summary>
        ''' 参数"葡萄牙文_巴西" 或者 "葡萄牙_葡萄牙 "。
        ''' </summary>
        Public Shared ReadOnly Property 葡萄牙文_巴西 As 多国语言
            Get
                ' Returns only the Brazil variant; the Portugal variant is the separate property
                ' 葡萄牙文_葡萄牙 below.
                Return New 多国语言 With {._标识1 = "816", ._名称1 = "Portuguese (Brazil)"}
            End Get
        End Property

        ''' <summary>
        ''' 设置 葡萄牙文_葡萄牙。
        ''' </summary>
        Public Shared ReadOnly Property 葡萄牙文_葡萄牙 As 多国语言
            Get
                Return New 多国语言 With {._标识1 = "2070", ._名称1 = "Portuguese (Portugal)"}
            End Get
        End Property

        ''' <summary>
        ''' 设置 罗马尼亚文。
        ''' </summary>
        Public Shared ReadOnly Property 罗马尼亚文 As 多国语言
            Get
                Return New 多国语言 With {._标识1 = "1048", ._名称1 = "Romanian"}
            End Get
        End Property

        ''' <summary>
        ''' 设置 俄文。
        ''' </summary>
        Public Shared ReadOnly Property 俄文 As 多国语言
            Get
                Return New 多国语言 With {._标识1 = "1049", ._名称1 = "Russian"}
            End Get
        End Property

        ''' <summary>
        ''' 设置 斯洛伐克文。
        ''' </summary>
        Public Shared ReadOnly Property 斯洛伐克文 As 多国语言
            Get
                Return New 多国语言 With {._标识1 = "1051", ._名称1 = "Slovak"}
            End Get
        End Property

        ''' <summary>
        ''' 设置 斯洛文尼亚文。
        ''' </summary>
        Public Shared ReadOnly Property 斯洛文尼亚文 As 多国语言
            Get
                Return New 多国语言 With {._标识1 = "1060", ._名称1 = "Slovenian"}
            End Get
        End Property

        ''' <summary>
        ''' 设置 塞尔维亚文。
        ''' </summary>
        Public Shared ReadOnly Property 塞尔维亚文 As 多国语言
            Get
                Return New 多国语言 With {._标识1 = "2074", ._名称1 = "Serbian"}
            End Get
        End Property

        ''' <summary>
        ''' 设置 瑞典文。
        ''' </summary>
        Public Shared ReadOnly Property 瑞典文 As 多国语言
            Get
                Return New 多国语言 With {._标识1 = "1053", ._名称1 = "Swedish"}
            End Get
        End Property

        ''' <summary>
        ''' 设置 泰文。
        ''' </summary>
        Public Shared ReadOnly Property 泰文 As 多国语言
            Get
                Return New 多国语言 With {._标识1 = "1054", ._名称1 = "Thai"}
            End Get
        End Property

        ''' <summary>
        ''' 设置 塔加洛语。
        ''' </summary>
        Public Shared ReadOnly Property 塔加洛语 As 多国语言
            Get
                Return New 多国语言 With {._标识1 = "1124", ._名称1 = "Tagalog"}
            End Get
        End Property

        ''' <summary>
        ''' 设置 土耳其文。
        ''' </summary>
        Public Shared ReadOnly Property 土耳其文 As 多国语言
            Get
                Return New 多国语言 With {._标识1 = "1055", ._名称1 = "Turkish"}
            End Get
        End Property

        ''' <summary>
        ''' 设置 乌克兰文。
        ''' </summary>
        Public Shared ReadOnly Property 乌克兰文 As 多国语言
            Get
                Return New 多国语言 With {._标识1 = "1058", ._名称1 = "Ukrainian"}
            End Get
        End Property

        ''' <summary>
        ''' 设置 越南文。
        ''' </summary>
        Public Shared ReadOnly Property 越南文 As 多国语言
            Get
                Return New 多国语言 With {._标识1 = "1066", ._名称1 = "Vietnamese"}
            End Get
        End Property
    End Structure
    ' 摘要:
    '     结构 主版本。
        ' <summary>
        ' 结构 主版本。
        ' </summary>
    <Serializable>
    Partial Public Structure 主版本
        ''' <summary>
        ''' Fields are Friend so other code in the assembly can fill them through object
        ''' initializers, while outside callers only read them through the properties below.
        ''' </summary>
        Friend _标识1 As String
        Friend _名称1 As String
        Friend _说明1 As String

        ''' <summary>
        ''' 获取 标识。
        ''' </summary>
        Public ReadOnly Property 标识 As String
            Get
                Return _标识1
            End Get
        End Property

        ''' <summary>
        ''' 获取 名称。
        ''' </summary>
        Public ReadOnly Property 名称 As String
            Get
                Return _名称1
            End Get
        End Property

        ''' <summary>
        ''' 获取 说明。
        ''' </summary>
        Public ReadOnly Property 说明 As String
            Get
                Return _说明1
            End Get
        End Property

        ''' <summary>
        ''' 主版本转文本。
        ''' </summary>
        Public Overrides Function ToString() As String
            ' A default 主版本 holds Nothing in its fields, and VB string comparison treats Nothing
            ' as equal to an empty string, so the default value prints as "DoNet".
            If 标识 = "" Then Return "DoNet"
            ' Otherwise the identifier goes in parentheses after the name, e.g. name "X" with
            ' identifier "5" gives "X(5)".
            Return $"{名称}({标识})"
        End Function

        ''' <summary>
        ''' 从文本转换为主版本。
        ''' </summary>
        Public Shared Widening Operator CType(标识或名称 As String) As 主版本
            ' Widening lets a string be assigned straight to a 主版本 variable; text that matches
            ' nothing yields the default value instead of an exception.
            Return 从标识或名称获取(标识或名称)
        End Operator

        ''' <summary>
        ''' 从标识或名称获取主版本。
        ''' </summary>
        Public Shared Function 从标识或名称获取(标识或名称 As String) As 主版本
            ' Exceptions from normalizing, reflection or casting are caught, so the function
            ' returns a value instead of propagating them.
            Try
                ' The throwaway instance is needed only to reach GetType() and to serve as the
                ' target passed to GetValue.
                Dim 实例 As 主版本 = New 主版本
                ' Lowering and trimming make matching ignore case and surrounding whitespace; a
                ' Nothing argument throws on ToLower and ends in the Catch, giving the default
                ' result.
                Dim 文本 As String = 标识或名称.ToLower().Replace("", "").Trim()
                If 文本.Contains("") Then
                    文本 = 文本.Substring(0, 文本.IndexOf(""))
                End If
                ' GetProperties returns public instance and Shared properties alike, so any public
                ' Shared presets of this structure are scanned together with 标识, 名称 and 说明.
                Dim 属性组 As PropertyInfo() = 实例.GetType().GetProperties()
                For Each 属性 As PropertyInfo In 属性组
                    If 属性.Name <> "" AndAlso 属性.Name <> "" AndAlso 属性.Name <> "" Then
                        ' For Shared properties GetValue ignores the instance argument, so each
                        ' preset getter simply returns its value.
                        Dim 项 As 主版本 = CType(属性.GetValue(实例, Nothing), 主版本)
                        ' The item's name is compared before its identifier, also lowered, and the
                        ' first property in reflection order that matches either one is returned.
                        If 项.名称.ToLower() = 文本 Then Return 项
                        If 项.标识.ToLower() = 文本 Then Return 项
                    End If
                Next
                ' No match returns Nothing, which for a structure is the default value, whose
                ' ToString gives "DoNet".
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
    End Structure
End Class

End Namespace
