Imports System.ComponentModel
Imports ZENRILIN

Namespace ZENRILIN
Partial Public Class 语言和版本

    Partial Public Structure 国家名称

        ''' <summary>
        ''' Every getter builds a new value on each read and runs the lookup three times. Callers
        ''' that read an entry inside a loop should keep it in a local rather than reading the
        ''' property again.
        ''' </summary>
        Public Shared ReadOnly Property 立陶宛 As 国家名称
            Get
                ' The structure is a value type. A caller that changes a field changes only its
                ' own copy, and the next read of this property starts from a new instance.
                Dim s = New 国家名称
                ' Every entry passes three distinct numbers in the same field order: English name,
                ' then abbreviation, then Chinese name. Moving a number to another line puts its
                ' text in the wrong field, and nothing here checks for that.
                s._英文名1 = IntConstOps.KMPqk3wUM(43420, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(43442, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(43450, IntConstOps.CIGTaprou)
                ' All three fields are assigned before the value is returned.
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 卢森堡 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(43460, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(43484, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(43492, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 拉脱维亚 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(43502, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(43518, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(43526, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 利比亚 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(43538, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(43554, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(43562, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        ''' <summary>
        ''' The parentheses after the property name change nothing. This getter behaves like the
        ''' entries written without them.
        ''' </summary>
        Public Shared ReadOnly Property 摩洛哥() As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(43572, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(43590, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(43598, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 摩纳哥() As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(43608, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(43624, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(43632, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 摩尔多瓦() As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(43642, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(43684, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(43692, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 马达加斯加 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(43704, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(43728, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(43736, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 马里 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(43750, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(43762, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(43770, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 缅甸 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(43778, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(43808, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(43816, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 蒙古 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(43824, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(43844, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(43852, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 马耳他 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(43860, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(43874, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(43882, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 毛里求斯 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(43892, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(43914, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(43922, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 马拉维 As 国家名称
            Get
                ' New 国家名称() and New 国家名称 are the same call in Visual Basic. Both start with every
                ' field set to Nothing.
                Dim s = New 国家名称()
                s._英文名1 = IntConstOps.KMPqk3wUM(43934, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(43950, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(43958, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 墨西哥 As 国家名称
            Get
                Dim s = New 国家名称()
                s._英文名1 = IntConstOps.KMPqk3wUM(43968, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(43984, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(43992, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 马来西亚 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(44002, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(44022, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(44030, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 莫桑比克 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(44042, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(44066, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(44074, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 纳米比亚 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(44086, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(44104, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(44112, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 尼日尔 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(44124, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(44138, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(44146, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 尼日利亚 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(44156, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(44174, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(44182, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 尼加拉瓜 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(44194, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(44216, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(44224, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 荷兰 As 国家名称
            Get
                Dim s = New 国家名称()
                s._英文名1 = IntConstOps.KMPqk3wUM(44236, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(44262, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(44270, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

        ''' <summary>
        ''' When adding an entry, copy this pattern in full. A missed assignment leaves that field
        ''' as Nothing in every value the getter returns, and callers would only notice when they
        ''' read it.
        ''' </summary>
        Public Shared ReadOnly Property 挪威 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.KMPqk3wUM(44278, IntConstOps.CIGTaprou)
                s._英文缩写1 = IntConstOps.KMPqk3wUM(44294, IntConstOps.CIGTaprou)
                s._中文名1 = IntConstOps.KMPqk3wUM(44302, IntConstOps.CIGTaprou)
                Return s
            End Get
        End Property

    End Structure
End Class
End Namespace
