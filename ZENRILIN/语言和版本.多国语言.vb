' Supplies two value types nested in 语言和版本: 国家名称, which holds a country's English name, two-letter
' code and Chinese name, and 多国语言, which pairs a language identifier such as "zh-CN" with a
' display name. Each preset is a shared read-only property whose getter builds a new instance and
' fills its Friend fields. A string converts to 多国语言 through the widening operator, which passes
' it to 从语言或标识名称获取. That function finds presets by reflecting over the structure's own properties,
' so a new shared 多国语言 property becomes reachable by name or identifier with no other change.
Imports System
Imports System.Reflection
Imports System.Windows.Forms

Namespace ZENRILIN
Partial Public Class 语言和版本
    ''' <summary> 表示一个国家的通常名称。
    ''' </summary>
    Partial Public Structure 国家名称
#Region "定义"
#End Region

        ''' <summary>
        ''' Each call builds a new 国家名称, so a caller that changes the fields of its copy never
        ''' changes what the next call returns.
        ''' </summary>
        Public Shared ReadOnly Property 南非 As 国家名称
            Get
                Dim r As New 国家名称
                r._英文名1 = "South Africa"
                r._英文缩写1 = "ZA"
                r._中文名1 = "南非"
                Return r
            End Get
        End Property

        Public Shared ReadOnly Property 赞比亚 As 国家名称
            Get
                Dim r As New 国家名称
                r._英文名1 = "Zambia"
                r._英文缩写1 = "ZM"
                r._中文名1 = "赞比亚"
                Return r
            End Get
        End Property

        Public Shared ReadOnly Property 扎伊尔 As 国家名称
            Get
                Dim r As New 国家名称
                r._英文名1 = "Zaire"
                r._英文缩写1 = "ZR"
                r._中文名1 = "扎伊尔"
                Return r
            End Get
        End Property

        Public Shared ReadOnly Property 津巴布韦 As 国家名称
            Get
                Dim r As New 国家名称
                r._英文名1 = "Zimbabwe"
                r._英文缩写1 = "ZW"
                r._中文名1 = "津巴布韦"
                Return r
            End Get
        End Property


    End Structure

    ''' <summary> 表示一种语言(Language)和地区信息(Region-Specific Information)或国家信息(Country-Specific Information)的组合。
    ''' </summary>
    <Serializable()>
    Partial Public Structure 多国语言
#Region "定义"
        ''' <summary>
        ''' These fields are Friend, so the preset getters and other code in the assembly can fill
        ''' them. Outside the assembly the pair can only be read, through 标识 and 名称.
        ''' </summary>
        Friend _标识1 As String
        Friend _名称1 As String
#End Region

        Public ReadOnly Property 标识 As String
            Get
                Return _标识1
            End Get
        End Property

        ''' <summary> 获取当前平台所支持的该国语言的名字串。通常不超过 31 个字符，并且可以在平台的区域设置中使用。
        ''' </summary>
        Public ReadOnly Property 名称 As String
            Get
                Return _名称1
            End Get
        End Property

        ''' <summary> 将一个语言名称或者系统预定义的平台标识隐式类型转换为 多国语言 实例。
        ''' </summary>
        ''' <param name="语言或标识名称">一个在 名称 属性或者 标识 属性指定的有效名称。</param>
        Public Shared Widening Operator CType(语言或标识名称 As String) As 多国语言
            ' A plain string can be used wherever a 多国语言 is expected. An unrecognised string
            ' converts to a default value instead of raising an error.
            Return 从语言或标识名称获取(语言或标识名称)
        End Operator

        ''' <summary> 从“标识”或者“名称”中获取语言类型。
        ''' </summary>
        ''' <param name="语言或标识名称">一个在 名称 属性或者 标识 属性指定的有效名称。</param>
        Public Shared Function 从语言或标识名称获取(语言或标识名称 As String) As 多国语言
            Try
                Dim r As New 多国语言
                ' Lower-cases the input, maps the full-width "（" and "）" to "(" and ")" and trims.
                ' Names are compared with that whole text; identifiers with the part before the
                ' first "(". For example, "ZH-CN（中国）" becomes "zh-cn" for identifiers.
                Dim n As String = Trim(LCase(语言或标识名称).Replace("（", "(").Replace("）", ")"))
                Dim 全称 As String = n
                If n.Contains("(") Then
                    n = n.Substring(0, n.IndexOf("("))
                End If
                ' r is used only to get the structure's type. The list holds the public shared
                ' presets and the two instance properties.
                Dim rs() As Reflection.PropertyInfo = r.GetType().GetProperties()
                Dim I As Integer
                For I = 0 To UBound(rs)
                    Dim rp As Reflection.PropertyInfo = rs(I)
                    ' 标识 and 名称 return strings, so they are skipped. Every other property is taken
                    ' to yield a 多国语言; one that does not makes the cast throw, and the function
                    ' returns the default.
                    If rp.Name <> "标识" AndAlso rp.Name <> "名称" Then
                        ' Invokes the preset's getter. Shared getters ignore r as a target, so
                        ' each candidate is a newly built instance.
                        Dim v As 多国语言 = CType(rp.GetValue(r, Nothing), 多国语言)
                        ' Names are matched against the whole normalized text. For example, the
                        ' input "英文（美国）" becomes "英文(美国)", which equals the lower-cased 名称 of
                        ' 英语_美国.
                        If LCase(v.名称) = 全称 Then
                            Return v
                        End If
                        ' Identifiers are matched against the part before "(". For example,
                        ' "EN-us(美国)" reduces to "en-us", which equals LCase("en-US"). For each
                        ' property the name test runs first, and the first property that passes
                        ' either test is returned.
                        If LCase(v.标识) = n Then
                            Return v
                        End If
                    End If
                Next
            Catch ex As Exception
                ' Any exception from normalization, reflection or the cast is swallowed. Nothing
                ' here yields a default 多国语言 whose 标识 and 名称 are Nothing.
                Return Nothing
            End Try
            ' Reached when no preset matches, including empty input, which after trimming equals
            ' no 名称 or 标识.
            Return Nothing
        End Function

        ''' <summary> 获取“标识、名称”字符串。
        ''' </summary>
        Public Overrides Function ToString() As String
            ' For 中文_中国 this gives "标识 = zh-CN,中文(中国)。".
            Return String.Format("标识 = {0},{1}。", Me.标识, Me.名称)
        End Function

        Public Shared ReadOnly Property 未指定 As 多国语言
            Get
                Dim r As New 多国语言
                ' The identifier and name hold the same text, so the lookup finds this preset
                ' whether "0x0000" is passed as a name or as an identifier.
                r._标识1 = "0x0000"
                r._名称1 = "0x0000"
                Return r
            End Get
        End Property

        Public Shared ReadOnly Property 中文_中国 As 多国语言
            Get
                Dim r As New 多国语言
                r._标识1 = "zh-CN"
                r._名称1 = "中文(中国)"
                Return r
            End Get
        End Property

        Public Shared ReadOnly Property 中文_台湾 As 多国语言
            Get
                Dim r As New 多国语言
                r._标识1 = "zh-TW"
                r._名称1 = "中文(台湾)"
                Return r
            End Get
        End Property

        Public Shared ReadOnly Property 中文_香港 As 多国语言
            Get
                Dim r As New 多国语言
                r._标识1 = "zh-HK"
                r._名称1 = "中文(香港)"
                Return r
            End Get
        End Property

        Public Shared ReadOnly Property 英语_美国 As 多国语言
            Get
                Dim r As New 多国语言
                r._标识1 = "en-US"
                r._名称1 = "英文(美国)"
                Return r
            End Get
        End Property

        Public Shared ReadOnly Property 英语_英国 As 多国语言
            Get
                Dim r As New 多国语言
                r._标识1 = "en-GB"
                r._名称1 = "英文(英国)"
                Return r
            End Get
        End Property

        Public Shared ReadOnly Property 英文_澳大利亚 As 多国语言
            Get
                Dim r As New 多国语言
                r._标识1 = "en-AU"
                r._名称1 = "英文(澳大利亚)"
                Return r
            End Get
        End Property

        Public Shared ReadOnly Property 英文_加拿大 As 多国语言
            Get
                Dim r As New 多国语言
                r._标识1 = "en-CA"
                r._名称1 = "英文(加拿大)"
                Return r
            End Get
        End Property

        Public Shared ReadOnly Property 英文_爱尔兰 As 多国语言
            Get
                Dim r As New 多国语言
                r._标识1 = "en-IE"
                r._名称1 = "英文(爱尔兰)"
                Return r
            End Get
        End Property

        Public Shared ReadOnly Property 英文_印度 As 多国语言
            Get
                Dim r As New 多国语言
                r._标识1 = "en-IN"
                r._名称1 = "英文(印度)"
                Return r
            End Get
        End Property

        Public Shared ReadOnly Property 英文_新西兰 As 多国语言
            Get
                Dim r As New 多国语言
                r._标识1 = "en-NZ"
                r._名称1 = "英文(新西兰)"
                Return r
            End Get
        End Property

        Public Shared ReadOnly Property 英文_新加坡 As 多国语言
            Get
                Dim r As New 多国语言
                r._标识1 = "en-SG"
                r._名称1 = "英文(新加坡)"
                Return r
            End Get
        End Property

        Public Shared ReadOnly Property 英文_南非 As 多国语言
            Get
                Dim r As New 多国语言
                r._标识1 = "en-ZA"
                r._名称1 = "英文(南非)"
                Return r
            End Get
        End Property

        Public Shared ReadOnly Property 阿拉伯文_埃及 As 多国语言
            Get
                Dim r As New 多国语言
                r._标识1 = "ar-EG"
                r._名称1 = "阿拉伯文(埃及)"
                Return r
            End Get
        End Property

    End Structure

End Class
End Namespace
