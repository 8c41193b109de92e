' Supplies predefined country-name values as shared read-only properties of the 国家名称 structure.
' Each getter builds a new 国家名称 with an object initializer that sets three fields: an English
' name, a three-letter abbreviation and a Chinese name. The properties share no state, and no call
' order is needed. Because 国家名称 is a structure, a caller that changes a returned value changes
' only its own copy and never the predefined entry.
Namespace ZENRILIN
Partial Public Class 语言和版本

#Region "国家名称"
    ''' <summary>
    ''' 预定义国家名称信息
    ''' </summary>
    Partial Public Structure 国家名称

#Region "字段定义"

#End Region

        ''' <summary>
        ''' The getter runs on every access and builds the value again each time, so each read gives
        ''' a separate value with the same three strings.
        ''' </summary>
        Public Shared ReadOnly Property 塞内加尔 As 国家名称
            Get
                ' The initializer sets the underscore-prefixed fields directly, which this code
                ' can do because it sits inside 国家名称 itself; a caller outside the structure gets
                ' the value already filled in.
                Return New 国家名称 With {._英文名1 = "Senegal", ._英文缩写1 = "Sen", ._中文名1 = "塞内加尔"}
            End Get
        End Property

        Public Shared ReadOnly Property 索马里 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Somoliya", ._英文缩写1 = "Som", ._中文名1 = "索马里"}
            End Get
        End Property

        Public Shared ReadOnly Property 叙利亚 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Suriya", ._英文缩写1 = "Syr", ._中文名1 = "叙利亚"}
            End Get
        End Property

        Public Shared ReadOnly Property 斯威士兰 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Suweishilan", ._英文缩写1 = "Swa", ._中文名1 = "斯威士兰"}
            End Get
        End Property

        Public Shared ReadOnly Property 乍得 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Zhade", ._英文缩写1 = "Zad", ._中文名1 = "乍得"}
            End Get
        End Property

        Public Shared ReadOnly Property 多哥 As 国家名称
            Get
                ' Abbreviations are stored exactly as written, including mixed case such as "ToG"
                ' here and "TuN" below, so a case-sensitive match on the abbreviation must use
                ' that exact spelling.
                Return New 国家名称 With {._英文名1 = "Duoge", ._英文缩写1 = "ToG", ._中文名1 = "多哥"}
            End Get
        End Property

        Public Shared ReadOnly Property 泰国 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Taiguo", ._英文缩写1 = "Tha", ._中文名1 = "泰国"}
            End Get
        End Property

        Public Shared ReadOnly Property 塔吉克斯坦 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Tajikesitan", ._英文缩写1 = "Taj", ._中文名1 = "塔吉克斯坦"}
            End Get
        End Property

        Public Shared ReadOnly Property 土库曼 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Tukumen", ._英文缩写1 = "Tuk", ._中文名1 = "土库曼"}
            End Get
        End Property

        Public Shared ReadOnly Property 突尼斯 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Tunisi", ._英文缩写1 = "TuN", ._中文名1 = "突尼斯"}
            End Get
        End Property

        Public Shared ReadOnly Property 土耳其 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Tueqi", ._英文缩写1 = "Tur", ._中文名1 = "土耳其"}
            End Get
        End Property

        Public Shared ReadOnly Property 坦桑尼亚 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Tansangniya", ._英文缩写1 = "Tan", ._中文名1 = "坦桑尼亚"}
            End Get
        End Property

        Public Shared ReadOnly Property 乌克兰 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Wukelan", ._英文缩写1 = "Ukr", ._中文名1 = "乌克兰"}
            End Get
        End Property

        Public Shared ReadOnly Property 乌干达 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Wuganda", ._英文缩写1 = "Uga", ._中文名1 = "乌干达"}
            End Get
        End Property

        ''' <summary>
        ''' The Chinese-name field always repeats the property's own name, so the property name and
        ''' the 中文名 value stay in step when an entry is added or renamed.
        ''' </summary>
        Public Shared ReadOnly Property 美国 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Meiguo", ._英文缩写1 = "Usa", ._中文名1 = "美国"}
            End Get
        End Property

        Public Shared ReadOnly Property 乌拉圭 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Wulagui", ._英文缩写1 = "Uru", ._中文名1 = "乌拉圭"}
            End Get
        End Property

        Public Shared ReadOnly Property 乌兹别克 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Wuzibieke", ._英文缩写1 = "Uzb", ._中文名1 = "乌兹别克"}
            End Get
        End Property

        Public Shared ReadOnly Property 圣文森特岛 As 国家名称
            Get
                ' An abbreviation is a fixed literal and is not computed from the English name, so
                ' editing one field does not update the others.
                Return New 国家名称 With {._英文名1 = "Shengwensitedao", ._英文缩写1 = "Ucs", ._中文名1 = "圣文森特岛"}
            End Get
        End Property

        Public Shared ReadOnly Property 委内瑞拉 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Weinuiruila", ._英文缩写1 = "Ven", ._中文名1 = "委内瑞拉"}
            End Get
        End Property

        Public Shared ReadOnly Property 越南 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Yuenan", ._英文缩写1 = "Vtn", ._中文名1 = "越南"}
            End Get
        End Property

        Public Shared ReadOnly Property 也门 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Yemen", ._英文缩写1 = "Yem", ._中文名1 = "也门"}
            End Get
        End Property

        ''' <summary>
        ''' Like every entry above, this one returns only literal strings, so adding a country means
        ''' copying this pattern with its three values.
        ''' </summary>
        Public Shared ReadOnly Property 南斯拉夫联盟 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "Nansilafalianmeng", ._英文缩写1 = "Yug", ._中文名1 = "南斯拉夫联盟"}
            End Get
        End Property

    End Structure
#End Region


End Class
End Namespace
