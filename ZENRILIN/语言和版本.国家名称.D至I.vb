Imports System.Security.Cryptography
Namespace ZENRILIN
Partial Public Class 语言和版本
    Partial Public Structure 国家名称
        ''' <summary>
        ''' English name; a default instance leaves it Nothing, and being Friend it can also be
        ''' written by any code in the same assembly.
        ''' </summary>
        Friend _英文名1 As String
        ''' <summary>
        ''' Two-letter uppercase code, for example DK for 丹麦; within this file every code is
        ''' distinct and the codes rise alphabetically in property order.
        ''' </summary>
        Friend _英文缩写1 As String
        ''' <summary>
        ''' Chinese name, which in this file always equals the name of the property that sets it.
        ''' </summary>
        Friend _中文名1 As String
        ''' <summary>
        ''' Assigning to 丹麦 inside its own getter writes the implicit return value rather than
        ''' reading the property again, so no recursion occurs; reading 丹麦 yields Denmark, DK and
        ''' 丹麦.
        ''' </summary>
        Public Shared ReadOnly Property 丹麦 As 国家名称
            Get
                丹麦._英文名1 = "Denmark"
                丹麦._英文缩写1 = "DK"
                丹麦._中文名1 = "丹麦"
            End Get
        End Property
        ''' <summary>
        ''' Code DO sorts after DK and before DZ, so the order follows the code rather than the
        ''' Chinese or English name.
        ''' </summary>
        Public Shared ReadOnly Property 多米尼加共和国 As 国家名称
            Get
                多米尼加共和国._英文名1 = "Dominican Republic"
                多米尼加共和国._英文缩写1 = "DO"
                多米尼加共和国._中文名1 = "多米尼加共和国"
            End Get
        End Property
        Public Shared ReadOnly Property 阿尔及利亚 As 国家名称
            Get
                阿尔及利亚._英文名1 = "Algeria"
                阿尔及利亚._英文缩写1 = "DZ"
                阿尔及利亚._中文名1 = "阿尔及利亚"
            End Get
        End Property
        Public Shared ReadOnly Property 厄瓜多尔 As 国家名称
            Get
                厄瓜多尔._英文名1 = "Ecuador"
                厄瓜多尔._英文缩写1 = "EC"
                厄瓜多尔._中文名1 = "厄瓜多尔"
            End Get
        End Property
        Public Shared ReadOnly Property 爱沙尼亚 As 国家名称
            Get
                爱沙尼亚._英文名1 = "Estonia"
                爱沙尼亚._英文缩写1 = "EE"
                爱沙尼亚._中文名1 = "爱沙尼亚"
            End Get
        End Property
        Public Shared ReadOnly Property 埃及 As 国家名称
            Get
                埃及._英文名1 = "Egypt"
                埃及._英文缩写1 = "EG"
                埃及._中文名1 = "埃及"
            End Get
        End Property
        Public Shared ReadOnly Property 西班牙 As 国家名称
            Get
                西班牙._英文名1 = "Spain"
                西班牙._英文缩写1 = "ES"
                西班牙._中文名1 = "西班牙"
            End Get
        End Property
        Public Shared ReadOnly Property 埃塞俄比亚 As 国家名称
            Get
                埃塞俄比亚._英文名1 = "Ethiopia"
                埃塞俄比亚._英文缩写1 = "ET"
                埃塞俄比亚._中文名1 = "埃塞俄比亚"
            End Get
        End Property
        Public Shared ReadOnly Property 芬兰 As 国家名称
            Get
                芬兰._英文名1 = "Finland"
                芬兰._英文缩写1 = "FI"
                芬兰._中文名1 = "芬兰"
            End Get
        End Property
        Public Shared ReadOnly Property 斐济 As 国家名称
            Get
                斐济._英文名1 = "Fiji"
                斐济._英文缩写1 = "FJ"
                斐济._中文名1 = "斐济"
            End Get
        End Property
        Public Shared ReadOnly Property 法国 As 国家名称
            Get
                法国._英文名1 = "France"
                法国._英文缩写1 = "FR"
                法国._中文名1 = "法国"
            End Get
        End Property
        Public Shared ReadOnly Property 加蓬 As 国家名称
            Get
                加蓬._英文名1 = "Gabon"
                加蓬._英文缩写1 = "GA"
                加蓬._中文名1 = "加蓬"
            End Get
        End Property
        ''' <summary>
        ''' The English name is the short form U.K. while the code is GB, so here the code and the
        ''' English name do not share initials.
        ''' </summary>
        Public Shared ReadOnly Property 英国 As 国家名称
            Get
                英国._英文名1 = "U.K."
                英国._英文缩写1 = "GB"
                英国._中文名1 = "英国"
            End Get
        End Property
        Public Shared ReadOnly Property 格林纳达 As 国家名称
            Get
                格林纳达._英文名1 = "Grenada"
                格林纳达._英文缩写1 = "GD"
                格林纳达._中文名1 = "格林纳达"
            End Get
        End Property
        Public Shared ReadOnly Property 格鲁吉亚 As 国家名称
            Get
                格鲁吉亚._英文名1 = "Georgia"
                格鲁吉亚._英文缩写1 = "GE"
                格鲁吉亚._中文名1 = "格鲁吉亚"
            End Get
        End Property
        Public Shared ReadOnly Property 加纳 As 国家名称
            Get
                加纳._英文名1 = "Ghana"
                加纳._英文缩写1 = "GH"
                加纳._中文名1 = "加纳"
            End Get
        End Property
        Public Shared ReadOnly Property 几内亚 As 国家名称
            Get
                几内亚._英文名1 = "Guinea"
                几内亚._英文缩写1 = "GN"
                几内亚._中文名1 = "几内亚"
            End Get
        End Property
        Public Shared ReadOnly Property 希腊 As 国家名称
            Get
                希腊._英文名1 = "Greece"
                希腊._英文缩写1 = "GR"
                希腊._中文名1 = "希腊"
            End Get
        End Property
        Public Shared ReadOnly Property 危地马拉 As 国家名称
            Get
                危地马拉._英文名1 = "Guatemala"
                危地马拉._英文缩写1 = "GT"
                危地马拉._中文名1 = "危地马拉"
            End Get
        End Property
        Public Shared ReadOnly Property 洪都拉斯 As 国家名称
            Get
                洪都拉斯._英文名1 = "Honduras"
                洪都拉斯._英文缩写1 = "HN"
                洪都拉斯._中文名1 = "洪都拉斯"
            End Get
        End Property
        Public Shared ReadOnly Property 匈牙利 As 国家名称
            Get
                匈牙利._英文名1 = "Hungary"
                匈牙利._英文缩写1 = "HU"
                匈牙利._中文名1 = "匈牙利"
            End Get
        End Property
        Public Shared ReadOnly Property 印度尼西亚 As 国家名称
            Get
                印度尼西亚._英文名1 = "Indonesia"
                印度尼西亚._英文缩写1 = "ID"
                印度尼西亚._中文名1 = "印度尼西亚"
            End Get
        End Property
        Public Shared ReadOnly Property 爱尔兰 As 国家名称
            Get
                爱尔兰._英文名1 = "Ireland"
                爱尔兰._英文缩写1 = "IE"
                爱尔兰._中文名1 = "爱尔兰"
            End Get
        End Property
    End Structure
End Class
End Namespace
