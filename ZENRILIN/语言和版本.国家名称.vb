' Defines a serializable value type that pairs a country's English name, three-letter English
' abbreviation and Chinese name, with one shared read-only property per country that builds a
' filled instance on each read. A string becomes one of these values through the lookup function
' or through the widening conversion, which forwards to it. The lookup walks the structure's
' properties by reflection, reads each preset and compares its three names with the normalized
' input, returning the first match.
Namespace ZENRILIN
Partial Public Class 语言和版本
    Sub New()
    End Sub
#Region "国家"
    <Serializable>
    Partial Public Structure 国家名称
        ''' <summary>
        ''' The value comes from a backing field that is set only in the presets' object
        ''' initializers, so a default instance returns Nothing here.
        ''' </summary>
        ReadOnly Property 英文名 As String
            Get
                Return Me._英文名1
            End Get
        End Property
        ReadOnly Property 英文缩写 As String
            Get
                Return Me._英文缩写1
            End Get
        End Property
        ReadOnly Property 中文名 As String
            Get
                Return Me._中文名1
            End Get
        End Property
        ''' <summary>
        ''' Because the conversion is widening, a plain string can be assigned where a 国家名称 is
        ''' expected without a cast. A string that matches nothing gives the default value, not an
        ''' error.
        ''' </summary>
        Public Shared Widening Operator CType(中文或英文名或英文缩写 As String) As 国家名称
            Return 从中文或英文名或英文缩写获取(中文或英文名或英文缩写)
        End Operator

        ''' <summary>
        ''' Matching ignores the case of Latin letters because both sides are upper-cased, and
        ''' ToUpper leaves Chinese names unchanged. For example, "afg" becomes "AFG", which equals
        ''' 阿富汗's abbreviation, so that preset is returned.
        ''' </summary>
        Public Shared Function 从中文或英文名或英文缩写获取(中文或英文名或英文缩写 As String) As 国家名称
            Try
                Dim 国家 As New 国家名称
                Dim 名称 As String = 中文或英文名或英文缩写.ToUpper().Replace("", "").Trim()
                If 名称.Contains("") Then
                    名称 = 名称.Substring(0, 名称.IndexOf(""))
                End If
                ' GetProperties returns public instance and shared properties alike, so the loop
                ' sees the name properties as well as every preset. If two presets share a name,
                ' reflection order decides which one wins.
                Dim 属性集 As System.Reflection.PropertyInfo() = 国家.GetType().GetProperties()
                For Each 属性 As System.Reflection.PropertyInfo In 属性集
                    If 属性.Name <> "" AndAlso 属性.Name <> "" AndAlso 属性.Name <> "" Then
                        ' For a shared property the instance argument is ignored, and each read
                        ' builds a new preset.
                        Dim 项 As 国家名称 = CType(属性.GetValue(国家, Nothing), 国家名称)
                        ' The checks run in a fixed order: English name, then abbreviation, then
                        ' Chinese name. The first equality returns at once.
                        If 项.英文名.ToUpper() = 名称 Then
                            Return 项
                        ElseIf 项.英文缩写.ToUpper() = 名称 Then
                            Return 项
                        ElseIf 项.中文名.ToUpper() = 名称 Then
                            Return 项
                        End If
                    End If
                Next
                ' Nothing for a structure is its default value, whose three fields are Nothing.
                ' The Catch below returns the same value, so callers cannot tell a miss from a
                ' caught exception.
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Overrides Function ToString() As String
            ' Doubled braces are literal braces, so 阿富汗 gives
            ' "ZENRILIN.语言和版本.国家名称{英文名:Afghanistan,英文缩写:AFG,中文名:阿富汗,}".
            Return $"ZENRILIN.语言和版本.国家名称{{英文名:{Me.英文名},英文缩写:{Me.英文缩写},中文名:{Me.中文名},}}"
        End Function

        ''' <summary>
        ''' This sentinel uses the same text for all three fields, so the lookup can match it by any
        ''' of them.
        ''' </summary>
        Shared ReadOnly Property 未指定 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "未指定",
                              ._英文缩写1 = "未指定",
                              ._中文名1 = "未指定"}
            End Get
        End Property

        ''' <summary>
        ''' Every preset follows this pattern: English name, three-letter abbreviation, Chinese
        ''' name. Adding another shared property of this type exposes it to the reflection loop.
        ''' </summary>
        Shared ReadOnly Property 阿联酋 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "United Arab Emirates",
                              ._英文缩写1 = "ARE",
                              ._中文名1 = "阿联酋"}
            End Get
        End Property
        Shared ReadOnly Property 阿富汗 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Afghanistan",
                              ._英文缩写1 = "AFG",
                              ._中文名1 = "阿富汗"}
            End Get
        End Property
        Shared ReadOnly Property 阿尔巴尼亚 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Albania",
                              ._英文缩写1 = "ALB",
                              ._中文名1 = "阿尔巴尼亚"}
            End Get
        End Property
        Shared ReadOnly Property 亚美尼亚 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Armenia",
                              ._英文缩写1 = "ARM",
                              ._中文名1 = "亚美尼亚"}
            End Get
        End Property
        Shared ReadOnly Property 安哥拉 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Angola",
                              ._英文缩写1 = "AGO",
                              ._中文名1 = "安哥拉"}
            End Get
        End Property
        Shared ReadOnly Property 阿根廷 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Argentina",
                              ._英文缩写1 = "ARG",
                              ._中文名1 = "阿根廷"}
            End Get
        End Property
        Shared ReadOnly Property 奥地利 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Austria",
                              ._英文缩写1 = "AUT",
                              ._中文名1 = "奥地利"}
            End Get
        End Property
        Shared ReadOnly Property 澳大利亚 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Australia",
                              ._英文缩写1 = "AUS",
                              ._中文名1 = "澳大利亚"}
            End Get
        End Property
        Shared ReadOnly Property 阿塞拜疆 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Azerbaijan",
                              ._英文缩写1 = "AZE",
                              ._中文名1 = "阿塞拜疆"}
            End Get
        End Property
        Shared ReadOnly Property 孟加拉 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Bangladesh",
                              ._英文缩写1 = "BGD",
                              ._中文名1 = "孟加拉"}
            End Get
        End Property
        Shared ReadOnly Property 比利时 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Belgium",
                              ._英文缩写1 = "BEL",
                              ._中文名1 = "比利时"}
            End Get
        End Property
        ''' <summary>
        ''' Like every preset, each read returns a fresh value, so changing a returned copy does not
        ''' affect later reads.
        ''' </summary>
        Shared ReadOnly Property 布基纳法索 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Burkina Faso",
                              ._英文缩写1 = "BFA",
                              ._中文名1 = "布基纳法索"}
            End Get
        End Property
    End Structure
#End Region
End Class
End Namespace
