' Defines a value type that describes a release edition by three strings: an English identifier, a
' Chinese display name and a Chinese explanation. Fifteen shared read-only properties act as a
' fixed catalogue of editions, from retail through trial to RTM. Each getter builds and returns a
' fresh instance, so callers never share state through these properties. Only code in the same
' assembly can set the three Friend fields, so outside callers can only obtain an edition through
' these properties.
Namespace ZENRILIN
Partial Public Class 语言和版本

    Partial Public Structure 次版本

        ''' <summary>
        ''' Identifier, such as "Retail". It matches the text before the full-width colon in the
        ''' property's Description attribute.
        ''' </summary>
        Friend _标识1 As String
        ''' <summary>
        ''' Chinese display name. Every getter sets it to the same text as the property's own name.
        ''' </summary>
        Friend _名称1 As String
        ''' <summary>
        ''' Explanation text. It repeats the part of the Description attribute after the colon, so
        ''' any edit must be made in both places.
        ''' </summary>
        Friend _说明1 As String

        ''' <summary>
        ''' The attribute text is the identifier, a full-width colon, then the 说明1 text. For this
        ''' property that gives "Retail" + "：" + the explanation set below.
        ''' </summary>
        <System.ComponentModel.Description("Retail：一般只针对个人的功能不是很全的版本，价格比较低，升级时间也有限制。")> _
        Public Shared ReadOnly Property 零售版 As 语言和版本.次版本
            Get
                ' A default-constructed structure has all three fields as Nothing. This is also
                ' what a caller gets from New 次版本 without using one of these properties.
                Dim _结果_ As New 语言和版本.次版本
                _结果_._标识1 = "Retail"
                _结果_._名称1 = "零售版"
                _结果_._说明1 = "一般只针对个人的功能不是很全的版本，价格比较低，升级时间也有限制。"
                ' The value is returned as a copy because this is a structure. Changing fields on
                ' the result does not affect later reads of 零售版, which build a new instance
                ' anyway.
                Return _结果_
            End Get
        End Property

        <System.ComponentModel.Description("Plus：这种大部分是在程序界面及多媒体功能上增强。")> _
        Public Shared ReadOnly Property 增强版 As 语言和版本.次版本
            Get
                Dim _结果_ As New 语言和版本.次版本
                _结果_._标识1 = "Plus"
                _结果_._名称1 = "增强版"
                _结果_._说明1 = "这种大部分是在程序界面及多媒体功能上增强。"
                Return _结果_
            End Get
        End Property

        <System.ComponentModel.Description("Preview：软件作者为了满足那些对新版本很关注的人，发布的可以看到大部分功能的测试软件。")> _
        Public Shared ReadOnly Property 预览版 As 语言和版本.次版本
            Get
                Dim _结果_ As New 语言和版本.次版本
                _结果_._标识1 = "Preview"
                _结果_._名称1 = "预览版"
                _结果_._说明1 = "软件作者为了满足那些对新版本很关注的人，发布的可以看到大部分功能的测试软件。"
                Return _结果_
            End Get
        End Property

        ''' <summary>
        ''' Identifier "Corporation" is distinct from "Enterprise" below. Code that matches editions
        ''' by identifier must keep these two apart even though both are enterprise editions.
        ''' </summary>
        <System.ComponentModel.Description("Corporation：只针对企业发布的全功能版本，服务非常齐全。")> _
        Public Shared ReadOnly Property 企业版 As 语言和版本.次版本
            Get
                Dim _结果_ As New 语言和版本.次版本
                _结果_._标识1 = "Corporation"
                _结果_._名称1 = "企业版"
                _结果_._说明1 = "只针对企业发布的全功能版本，服务非常齐全。"
                Return _结果_
            End Get
        End Property

        <System.ComponentModel.Description("Enterprise：只针对大型企业发布的全功能版本，价格比较昂贵，服务非常齐全。")> _
        Public Shared ReadOnly Property 大客户企业版 As 语言和版本.次版本
            Get
                ' Two values from the same property compare equal under the default
                ' ValueType.Equals, because all three string fields hold equal text.
                Dim _结果_ As New 语言和版本.次版本
                _结果_._标识1 = "Enterprise"
                _结果_._名称1 = "大客户企业版"
                _结果_._说明1 = "只针对大型企业发布的全功能版本，价格比较昂贵，服务非常齐全。"
                Return _结果_
            End Get
        End Property

        <System.ComponentModel.Description("Standard：软件商推荐大家使用的版本，这种版本一般比较稳定，BUG少。")> _
        Public Shared ReadOnly Property 标准版 As 语言和版本.次版本
            Get
                Dim _结果_ As New 语言和版本.次版本
                _结果_._标识1 = "Standard"
                _结果_._名称1 = "标准版"
                _结果_._说明1 = "软件商推荐大家使用的版本，这种版本一般比较稳定，BUG少。"
                Return _结果_
            End Get
        End Property

        ''' <summary>
        ''' Mini, paired with Express below, is described as simple feature removal. Express is
        ''' described as tailored development instead.
        ''' </summary>
        <System.ComponentModel.Description("Mini：也叫精简版，只有最基本的功能，为那些想节省硬盘空间或者不追求华丽的人准备的。")> _
        Public Shared ReadOnly Property 迷你版 As 语言和版本.次版本
            Get
                Dim _结果_ As New 语言和版本.次版本
                _结果_._标识1 = "Mini"
                _结果_._名称1 = "迷你版"
                _结果_._说明1 = "也叫精简版，只有最基本的功能，为那些想节省硬盘空间或者不追求华丽的人准备的。"
                Return _结果_
            End Get
        End Property

        <System.ComponentModel.Description("Premium：可以理解为对软件进行了最大限度的优化，属于优质版本或者高级版本。")> _
        Public Shared ReadOnly Property 超值版 As 语言和版本.次版本
            Get
                Dim _结果_ As New 语言和版本.次版本
                _结果_._标识1 = "Premium"
                _结果_._名称1 = "超值版"
                _结果_._说明1 = "可以理解为对软件进行了最大限度的优化，属于优质版本或者高级版本。"
                Return _结果_
            End Get
        End Property

        <System.ComponentModel.Description("Professional：在原始版本基础上进行了修改或加强，使其比其原先版本存在更为广阔的功能和某一方面的独特优势。")> _
        Public Shared ReadOnly Property 专业版 As 语言和版本.次版本
            Get
                Dim _结果_ As New 语言和版本.次版本
                _结果_._标识1 = "Professional"
                _结果_._名称1 = "专业版"
                _结果_._说明1 = "在原始版本基础上进行了修改或加强，使其比其原先版本存在更为广阔的功能和某一方面的独特优势。"
                Return _结果_
            End Get
        End Property

        <System.ComponentModel.Description("Express：有别于精简版，它是针对必要功能的定制开发，去掉不必要的功能，而不是简单的功能删减。")> _
        Public Shared ReadOnly Property 简易版 As 语言和版本.次版本
            Get
                ' The identifier is "Express", not "Mini". The two editions share no field values.
                Dim _结果_ As New 语言和版本.次版本
                _结果_._标识1 = "Express"
                _结果_._名称1 = "简易版"
                _结果_._说明1 = "有别于精简版，它是针对必要功能的定制开发，去掉不必要的功能，而不是简单的功能删减。"
                Return _结果_
            End Get
        End Property

        <System.ComponentModel.Description("Deluxe：在原始版本基础上进行了修改或加强，主要体现在用户界面和扩展功能。")> _
        Public Shared ReadOnly Property 豪华版 As 语言和版本.次版本
            Get
                Dim _结果_ As New 语言和版本.次版本
                _结果_._标识1 = "Deluxe"
                _结果_._名称1 = "豪华版"
                _结果_._说明1 = "在原始版本基础上进行了修改或加强，主要体现在用户界面和扩展功能。"
                Return _结果_
            End Get
        End Property

        <System.ComponentModel.Description("Registered：用户已通过软件注册渠道进行了注册，比如给软件提供商缴纳了相关费用，或是提交了注册码。")> _
        Public Shared ReadOnly Property 已注册版 As 语言和版本.次版本
            Get
                Dim _结果_ As New 语言和版本.次版本
                _结果_._标识1 = "Registered"
                _结果_._名称1 = "已注册版"
                _结果_._说明1 = "用户已通过软件注册渠道进行了注册，比如给软件提供商缴纳了相关费用，或是提交了注册码。"
                Return _结果_
            End Get
        End Property

        <System.ComponentModel.Description("Multilanguage：允许用户在多国语言间进行切换的版本。")> _
        Public Shared ReadOnly Property 多国语言版 As 语言和版本.次版本
            Get
                Dim _结果_ As New 语言和版本.次版本
                _结果_._标识1 = "Multilanguage"
                _结果_._名称1 = "多国语言版"
                _结果_._说明1 = "允许用户在多国语言间进行切换的版本。"
                Return _结果_
            End Get
        End Property

        ''' <summary>
        ''' Trial's explanation notes it may become a full version after registration. Registered is
        ''' a separate catalogue entry, and nothing here converts one to the other.
        ''' </summary>
        <System.ComponentModel.Description("Trial：含有某些限制，如时间、功能，注册后也有可能变为正式版。")> _
        Public Shared ReadOnly Property 试用版 As 语言和版本.次版本
            Get
                Dim _结果_ As New 语言和版本.次版本
                _结果_._标识1 = "Trial"
                _结果_._名称1 = "试用版"
                _结果_._说明1 = "含有某些限制，如时间、功能，注册后也有可能变为正式版。"
                Return _结果_
            End Get
        End Property

        <System.ComponentModel.Description("RTM：这基本就是最终的版本，英文是 Release To Manufacture，意思是发布到生产商。通常，这是提供给OEM厂商进行批量刻盘或集成所用。")> _
        Public Shared ReadOnly Property 最终批量版 As 语言和版本.次版本
            Get
                Dim _结果_ As New 语言和版本.次版本
                ' Identifier "RTM" is the only all-capitals abbreviation in the catalogue. Its
                ' explanation expands it as Release To Manufacture.
                _结果_._标识1 = "RTM"
                _结果_._名称1 = "最终批量版"
                _结果_._说明1 = "这基本就是最终的版本，英文是 Release To Manufacture，意思是发布到生产商。通常，这是提供给OEM厂商进行批量刻盘或集成所用。"
                Return _结果_
            End Get
        End Property

    End Structure

End Class

End Namespace
