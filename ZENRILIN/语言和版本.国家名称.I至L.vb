' Supplies a fixed set of countries as shared read-only properties of 国家名称, one property per
' country, for countries whose two-letter codes start with I, J, K or L (plus one with C). Each
' getter builds a fresh value through an object initializer that sets three fields: a lowercase
' English name, an uppercase two-letter code and a Chinese name. The properties hold no state and
' do not depend on each other, so they can be read in any order.
Namespace ZENRILIN
Partial Public Class 语言和版本
    Partial Public Structure 国家名称

        ''' <summary>以色列</summary>
        Public Shared ReadOnly Property 以色列 As 国家名称
            Get
                ' Each read builds a new value, and since 国家名称 is a Structure the caller gets its
                ' own copy, so changing fields on a returned value never changes what later reads
                ' of this property return.
                ' Two reads of the same property give separate copies with equal field values, so
                ' compare entries by their fields rather than expecting one shared instance.
                Return New 国家名称 With {._英文名1 = "israel", ._英文缩写1 = "IL", ._中文名1 = "以色列"}
            End Get
        End Property

        ''' <summary>印度</summary>
        Public Shared ReadOnly Property 印度 As 国家名称
            Get
                ' All getters share one shape: the English name is lowercase, the code is two
                ' uppercase letters and the Chinese name matches the summary tag. A new entry
                ' should keep that casing so it compares equal field by field with values from its
                ' siblings.
                Return New 国家名称 With {._英文名1 = "india", ._英文缩写1 = "IN", ._中文名1 = "印度"}
            End Get
        End Property

        ''' <summary>伊拉克</summary>
        Public Shared ReadOnly Property 伊拉克 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "iraq", ._英文缩写1 = "IQ", ._中文名1 = "伊拉克"}
            End Get
        End Property

        ''' <summary>伊朗</summary>
        Public Shared ReadOnly Property 伊朗 As 国家名称
            Get
                ' "iraq" and "iran" differ only in their last letter, and their codes IQ and IR
                ' also differ only in the last letter. Matching on a prefix of either field would
                ' confuse the two.
                Return New 国家名称 With {._英文名1 = "iran", ._英文缩写1 = "IR", ._中文名1 = "伊朗"}
            End Get
        End Property

        ''' <summary>冰岛</summary>
        Public Shared ReadOnly Property 冰岛 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "iceland", ._英文缩写1 = "IS", ._中文名1 = "冰岛"}
            End Get
        End Property

        ''' <summary>意大利</summary>
        Public Shared ReadOnly Property 意大利 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "italy", ._英文缩写1 = "IT", ._中文名1 = "意大利"}
            End Get
        End Property

        ''' <summary>牙买加</summary>
        Public Shared ReadOnly Property 牙买加 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "jamaica", ._英文缩写1 = "JM", ._中文名1 = "牙买加"}
            End Get
        End Property

        ''' <summary>约旦</summary>
        Public Shared ReadOnly Property 约旦 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "jordan", ._英文缩写1 = "JO", ._中文名1 = "约旦"}
            End Get
        End Property

        ''' <summary>日本</summary>
        Public Shared ReadOnly Property 日本 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "japan", ._英文缩写1 = "JP", ._中文名1 = "日本"}
            End Get
        End Property

        ''' <summary>吉尔吉斯坦</summary>
        Public Shared ReadOnly Property 吉尔吉斯坦 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "kyrgyzstan", ._英文缩写1 = "KG", ._中文名1 = "吉尔吉斯坦"}
            End Get
        End Property

        ''' <summary>柬埔寨</summary>
        Public Shared ReadOnly Property 柬埔寨 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "cambodia", ._英文缩写1 = "KH", ._中文名1 = "柬埔寨"}
            End Get
        End Property

        ''' <summary>北朝鲜</summary>
        Public Shared ReadOnly Property 北朝鲜 As 国家名称
            Get
                ' English names with more than one word join the words with an underscore, as in
                ' "north_korea", not with a space. Text from elsewhere must be converted to that
                ' form before it is compared with this field.
                Return New 国家名称 With {._英文名1 = "north_korea", ._英文缩写1 = "KP", ._中文名1 = "北朝鲜"}
            End Get
        End Property

        ''' <summary>韩国</summary>
        Public Shared ReadOnly Property 韩国 As 国家名称
            Get
                ' The two Korea entries differ only in the code letter (KP here, KR there) and in
                ' the first word of the English name.
                Return New 国家名称 With {._英文名1 = "south_korea", ._英文缩写1 = "KR", ._中文名1 = "韩国"}
            End Get
        End Property

        ''' <summary>科特迪瓦共和国</summary>
        Public Shared ReadOnly Property 科特迪瓦共和国 As 国家名称
            Get
                ' The code here is CI, the only one in this group that does not begin with I, J, K
                ' or L. Anything that assumes every code in this set falls in that range will
                ' treat this entry differently.
                Return New 国家名称 With {._英文名1 = "ivory_coast", ._英文缩写1 = "CI", ._中文名1 = "科特迪瓦共和国"}
            End Get
        End Property

        ''' <summary>科威特</summary>
        Public Shared ReadOnly Property 科威特 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "kuwait", ._英文缩写1 = "KW", ._中文名1 = "科威特"}
            End Get
        End Property

        ''' <summary>哈萨克</summary>
        Public Shared ReadOnly Property 哈萨克 As 国家名称
            Get
                ' The Chinese name is the short form 哈萨克, while the English name is the full
                ' "kazakhstan". A match on the Chinese field must use exactly this text.
                Return New 国家名称 With {._英文名1 = "kazakhstan", ._英文缩写1 = "KZ", ._中文名1 = "哈萨克"}
            End Get
        End Property

        ''' <summary>老挝</summary>
        Public Shared ReadOnly Property 老挝 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "laos", ._英文缩写1 = "LA", ._中文名1 = "老挝"}
            End Get
        End Property

        ''' <summary>黎巴嫩</summary>
        Public Shared ReadOnly Property 黎巴嫩 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "lebanon", ._英文缩写1 = "LB", ._中文名1 = "黎巴嫩"}
            End Get
        End Property

        ''' <summary>圣卢西亚</summary>
        Public Shared ReadOnly Property 圣卢西亚 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "saint_lucia", ._英文缩写1 = "LC", ._中文名1 = "圣卢西亚"}
            End Get
        End Property

        ''' <summary>列支敦士登</summary>
        Public Shared ReadOnly Property 列支敦士登 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "liechtenstein", ._英文缩写1 = "LI", ._中文名1 = "列支敦士登"}
            End Get
        End Property

        ''' <summary>斯里兰卡</summary>
        Public Shared ReadOnly Property 斯里兰卡 As 国家名称
            Get
                Return New 国家名称 With {._英文名1 = "sri_lanka", ._英文缩写1 = "LK", ._中文名1 = "斯里兰卡"}
            End Get
        End Property

        ''' <summary>利比里亚</summary>
        Public Shared ReadOnly Property 利比里亚 As 国家名称
            Get
                ' Nothing in this structure lists or registers these properties, so a caller
                ' reaches each entry only by its property name. Adding a country means adding one
                ' more property of this same form.
                Return New 国家名称 With {._英文名1 = "liberia", ._英文缩写1 = "LR", ._中文名1 = "利比里亚"}
            End Get
        End Property

    End Structure
End Class
End Namespace
