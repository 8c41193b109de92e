' Defines the predefined values of two version-kind structures: main release stages (alpha, beta,
' demo, release, RC) and secondary editions (enhanced, free, full, shareware, upgrade). Each
' shared property builds a fresh value by filling the identifier, name and note fields, and
' carries a System.ComponentModel Description attribute with a longer explanation. The secondary
' structure can also be rebuilt from text. A string converts implicitly through a lookup that
' scans the structure's public properties by reflection and returns the first value whose
' identifier or name matches. ToString writes identifier(name), a form the lookup reduces back to
' the identifier.
Imports System.ComponentModel

Namespace ZENRILIN
Partial Class 语言和版本
    Partial Structure 主版本
        <Description("表示未特定为某个版本")> Public Shared ReadOnly Property 未指定 As 主版本
            Get
                ' Every field is left Nothing, which sets the unspecified value apart from the
                ' named stages below.
                Dim r As New 主版本
                r._标识1 = vbNullString
                r._名称1 = vbNullString
                r._说明1 = vbNullString
                Return r
            End Get
        End Property
        <Description("Alpha：通常会送交到开发软件的组织或社群中的各个软件测试者，用作内部测试。在市场上，越来越多公司会邀请外部的客户或合作伙伴参与其软件的Alpha测试阶段。这令软件在此阶段有更大的可用性测试。")> Public Shared ReadOnly Property 内部测试版 As 主版本
            Get
                ' The getter builds a new value on each call, so every caller receives its own
                ' copy of the structure.
                Dim r As New 主版本
                r._标识1 = "alpha"
                r._名称1 = "Alpha"
                r._说明1 = "内部测试版"
                Return r
            End Get
        End Property
        <Description("Beta：软件开发公司为对外宣传，将非正式产品免费发送给具有典型性的用户，让用户测试该软件的不足之处及存在问题，以便在正式发行前进一步改进和完善 。一般可通过Internet免费下载，也可以向软件公司索取。Beta版本是第一个对外公开的软件版本，是由公众参与的测试阶段。一般来说，Beta包含所有功能，但可能有一些已知问题和较轻微的臭虫（Bug）。
      Beta版本的测试者通常是开发软件的组织的客户，他们会以免费或优惠价钱得到软件，但会成为组织的免费测试者。Beta版本主要测试产品的支援和市场反应（在邀请Beta用户时）等。")> Public Shared ReadOnly Property 外部测试版 As 主版本
            Get
                Dim r As New 主版本
                r._标识1 = "beta"
                r._名称1 = "Beta"
                r._说明1 = "外部测试版"
                Return r
            End Get
        End Property
        <Description("Demo：主要是演示正式软件的部分功能，用户可以从中得知软件的基本操作，为正式产品的发售扩大影响。如果是游戏的话，则只有一两个关卡可以玩。该版本也可以从Internet上免费下载。")> Public Shared ReadOnly Property 演示版 As 主版本
            Get
                Dim r As New 主版本
                r._标识1 = "demo"
                r._名称1 = "Demo"
                r._说明1 = "演示版"
                Return r
            End Get
        End Property
        <Description("Release：稳定的发行版，可从Internet上免费下载。")> Public Shared ReadOnly Property 发行版 As 主版本
            Get
                Dim r As New 主版本
                r._标识1 = "release"
                r._名称1 = "Release"
                r._说明1 = "发行版"
                Return r
            End Get
        End Property
        <Description("Release Candidate：指可能成为最终产品的版本，如果没有再出现问题则可释出正式版本。在此阶段，产品包含所有功能亦不会出现严重问题。通常此阶段的产品是接近完整的。")> Public Shared ReadOnly Property RC版 As 主版本
            Get
                Dim r As New 主版本
                r._标识1 = "rc"
                r._名称1 = "RC"
                r._说明1 = "Release Candidate"
                Return r
            End Get
        End Property
    End Structure
    <Serializable>
    Partial Structure 次版本
        Private _标识 As String
        Private _名称 As String
        Private _说明 As String
        Public ReadOnly Property 标识 As String
            Get
                ' These read-only properties expose the fields that the shared getters fill in.
                Return _标识1
            End Get
        End Property
        Public Overrides Function ToString() As String
            ' Len returns 0 for Nothing as well as for empty text, so the unspecified value prints
            ' as Nothing; 升级版 prints as upgrade(升级).
            If Len(_标识1) <> 0 Then
                Return String.Format("{0}({1})", 标识, 名称)
            End If
            Return vbNullString
        End Function
        Public ReadOnly Property 名称 As String
            Get
                Return _名称1
            End Get
        End Property
        Public ReadOnly Property 说明 As String
            Get
                Return _说明1
            End Get
        End Property
        ''' <summary>
        ''' Widening lets a string be assigned straight to a 次版本 variable; text that matches nothing
        ''' converts to the default value rather than raising an error.
        ''' </summary>
        Public Shared Widening Operator CType(标识或名称 As String) As 次版本
            Return 从标识或名称获取(标识或名称)
        End Operator
        Public Shared Function 从标识或名称获取(标识或名称 As String) As 次版本
            Try
                Dim m版本 As New 次版本
                ' GetProperties returns public instance and shared properties; the shared ones are
                ' the predefined values compared below.
                Dim tx = m版本.GetType.GetProperties
                Dim temp As 次版本
                ' Full-width parentheses are normalised and everything from the last ( is dropped,
                ' so upgrade(升级) becomes upgrade, which matches the 标识 of 升级版.
                Dim tm As String = 标识或名称.Trim.Replace("（", "(").Trim
                If tm.Contains("(") Then
                    tm = tm.Substring(0, tm.LastIndexOf("("))
                End If
                Dim i = 0
                Do While i < tx.Length
                    Dim p = tx(i)
                    ' The three instance properties are skipped because they return text, not 次版本
                    ' values.
                    If p.Name <> "标识" AndAlso p.Name <> "名称" AndAlso p.Name <> "说明" Then
                        ' For a shared property the instance argument is ignored, so this call
                        ' runs the predefined value's getter.
                        Dim r = p.GetValue(m版本, Nothing)
                        Dim rv As 次版本
                        ' A null result falls back to temp, which is never assigned and so holds
                        ' the default value.
                        If r Is Nothing Then
                            rv = temp
                        Else
                            rv = CType(r, 次版本)
                        End If
                        If rv.标识.Trim = tm OrElse rv.名称.Trim = tm Then
                            Return rv
                        End If
                    End If
                    i += 1
                Loop
                ' Nothing for a structure is its default value, with all three fields Nothing, the
                ' same content as 未指定.
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        <Description("表示未特定为某个版本")> Shared ReadOnly Property 未指定 As 次版本
            Get
                Dim r As New 次版本
                r._标识1 = vbNullString
                r._名称1 = vbNullString
                r._说明1 = vbNullString
                Return r
            End Get
        End Property
        <Description("Enhanced：如果是一般软件，一般称作""增强版""，会加入一些实用的新功能。如果是游戏，一般称作""加强版""，会加入一些新的游戏场景和游戏情节等。这是正式发售的版本。")> Shared ReadOnly Property 增强版或加强版 As 次版本
            Get
                Dim r As New 次版本
                r._标识1 = "enhanced"
                r._名称1 = "增强版或加强版"
                r._说明1 = "Enhanced"
                Return r
            End Get
        End Property
        <Description("Free：这一般是个人或自由软件联盟组织的成员制作的软件，希望免费给大家使用，没有版权，一般也是通过Internet免费下载。")> Shared ReadOnly Property 自由版_免费版 As 次版本
            Get
                Dim r As New 次版本
                r._标识1 = "free"
                ' Matching by name needs the whole slash-separated string Free/自由版/免费版, while the
                ' identifier free alone is enough.
                r._名称1 = "Free/自由版/免费版"
                r._说明1 = "自由版，免费版"
                Return r
            End Get
        End Property
        <Description("Full：也就是正式版，是最终正式发售的版本。")> Shared ReadOnly Property 完全版_完整版 As 次版本
            Get
                Dim r As New 次版本
                r._标识1 = "full"
                r._名称1 = "Full"
                r._说明1 = "完全版，也就是正式版，是最终正式发售的版本。"
                Return r
            End Get
        End Property
        <Description("Shareware：有些公司为了吸引客户，对于他们制作的某些软件，可以让用户通过Internet免费下载的方式获取。不过，此版本软件多会带有一些使用时间或次数的限制，但可以利用在线注册或电子注册成为正式版用户。")> Shared ReadOnly Property 共享版 As 次版本
            Get
                Dim r As New 次版本
                r._标识1 = "shareware"
                ' The name is 共享 without 版, so the text 共享版 matches neither this identifier nor
                ' this name.
                r._名称1 = "共享"
                r._说明1 = "共享版"
                Return r
            End Get
        End Property
        <Description("Upgrade：当你有某个软件以前的正式版本时，可以购买升级版，将你的软件升级为最新版。升级后的软件与正式版在功能上相同，但价格会低些，这主要是为了给原有的正版用户提供优惠。")> Shared ReadOnly Property 升级版 As 次版本
            Get
                Dim r As New 次版本
                r._标识1 = "upgrade"
                r._名称1 = "升级"
                r._说明1 = "升级版"
                Return r
            End Get
        End Property
    End Structure
End Class
End Namespace
