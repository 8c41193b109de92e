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
                s._英文名1 = IntConstOps.DecodeString(43420, IntConstOps.Table)
                ' The abbreviation is filled by the same call as the two name fields, with only
                ' the number argument changed. The returned text is stored as it comes, with no
                ' trimming, case change or Nothing check in this getter.
                s._英文缩写1 = IntConstOps.DecodeString(43442, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(43450, IntConstOps.Table)
                ' All three fields are assigned before the value is returned.
                Return s
            End Get
        End Property

        ''' <summary>
        ''' The arguments never repeat across the file and rise in the order the entries appear,
        ''' from 43420 in 立陶宛 to 44302 in 挪威. Within an entry they rise too, as with 43460, 43484
        ''' and 43492 here. A new entry must be given its own three numbers; copying another entry's
        ''' numbers passes that entry's exact arguments.
        ''' </summary>
        Public Shared ReadOnly Property 卢森堡 As 国家名称
            Get
                ' s is local to this getter. If a DecodeString call throws, the exception leaves
                ' the property, and the caller receives no partly filled 国家名称.
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.DecodeString(43460, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(43484, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(43492, IntConstOps.Table)
                Return s
            End Get
        End Property

        ''' <summary>
        ''' Being Shared and ReadOnly, the property has no setter, so no caller can replace the
        ''' entry. A caller can change fields only on the copy it receives, and only from inside
        ''' this assembly, because the fields are Friend.
        ''' </summary>
        Public Shared ReadOnly Property 拉脱维亚 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.DecodeString(43502, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(43518, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(43526, IntConstOps.Table)
                ' Return s copies the structure out, so the local s is discarded after each read
                ' and nothing is cached.
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 利比亚 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.DecodeString(43538, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(43554, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(43562, IntConstOps.Table)
                Return s
            End Get
        End Property

        ''' <summary>
        ''' The parentheses after the property name change nothing. This getter behaves like the
        ''' entries written without them.
        ''' </summary>
        Public Shared ReadOnly Property 摩洛哥() As 国家名称
            Get
                ' Only the property's declaration differs from the entries above; the body uses
                ' the same three-call layout.
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.DecodeString(43572, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(43590, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(43598, IntConstOps.Table)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 摩纳哥() As 国家名称
            Get
                Dim s = New 国家名称
                ' IntConstOps.Table is passed unchanged to every call in every entry, so the
                ' number is the only argument that tells one field's call apart from another.
                s._英文名1 = IntConstOps.DecodeString(43608, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(43624, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(43632, IntConstOps.Table)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 摩尔多瓦() As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.DecodeString(43642, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(43684, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(43692, IntConstOps.Table)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 马达加斯加 As 国家名称
            Get
                Dim s = New 国家名称
                ' The three assignments touch separate fields, and each stores its call's result
                ' into its own field, so no field's value is built from another's.
                s._英文名1 = IntConstOps.DecodeString(43704, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(43728, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(43736, IntConstOps.Table)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 马里 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.DecodeString(43750, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(43762, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(43770, IntConstOps.Table)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 缅甸 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.DecodeString(43778, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(43808, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(43816, IntConstOps.Table)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 蒙古 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.DecodeString(43824, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(43844, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(43852, IntConstOps.Table)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 马耳他 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.DecodeString(43860, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(43874, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(43882, IntConstOps.Table)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 毛里求斯 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.DecodeString(43892, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(43914, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(43922, IntConstOps.Table)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 马拉维 As 国家名称
            Get
                ' New 国家名称() and New 国家名称 are the same call in Visual Basic. Both start with every
                ' field set to Nothing.
                Dim s = New 国家名称()
                ' Each field starts as Nothing from the constructor and keeps that value only if
                ' its assignment line is removed; with all three lines present, none is left unset
                ' before Return.
                s._英文名1 = IntConstOps.DecodeString(43934, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(43950, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(43958, IntConstOps.Table)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 墨西哥 As 国家名称
            Get
                Dim s = New 国家名称()
                s._英文名1 = IntConstOps.DecodeString(43968, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(43984, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(43992, IntConstOps.Table)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 马来西亚 As 国家名称
            Get
                ' Separate reads, even of different entries, share no state through s, because
                ' each getter declares its own local and fills it from the start.
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.DecodeString(44002, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(44022, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(44030, IntConstOps.Table)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 莫桑比克 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.DecodeString(44042, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(44066, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(44074, IntConstOps.Table)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 纳米比亚 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.DecodeString(44086, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(44104, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(44112, IntConstOps.Table)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 尼日尔 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.DecodeString(44124, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(44138, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(44146, IntConstOps.Table)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 尼日利亚 As 国家名称
            Get
                Dim s = New 国家名称
                ' A search that loops over entries by reading each property calls DecodeString
                ' three times per entry on every pass, since no result is stored between reads.
                s._英文名1 = IntConstOps.DecodeString(44156, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(44174, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(44182, IntConstOps.Table)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 尼加拉瓜 As 国家名称
            Get
                Dim s = New 国家名称
                s._英文名1 = IntConstOps.DecodeString(44194, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(44216, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(44224, IntConstOps.Table)
                Return s
            End Get
        End Property

        Public Shared ReadOnly Property 荷兰 As 国家名称
            Get
                ' The parentheses on this New have no effect, and the entry follows the same
                ' layout as the others.
                Dim s = New 国家名称()
                s._英文名1 = IntConstOps.DecodeString(44236, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(44262, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(44270, IntConstOps.Table)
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
                s._英文名1 = IntConstOps.DecodeString(44278, IntConstOps.Table)
                s._英文缩写1 = IntConstOps.DecodeString(44294, IntConstOps.Table)
                s._中文名1 = IntConstOps.DecodeString(44302, IntConstOps.Table)
                ' As the last entry in this file, 挪威 holds the highest arguments here, 44278,
                ' 44294 and 44302. An entry added after it keeps the rising order only if it uses
                ' larger numbers.
                Return s
            End Get
        End Property

    End Structure
End Class
End Namespace
