' Named parsers kept in _parsers each cut a slice out of an incoming byte array and turn it into a
' result. A full pass first clears every result, then runs the parsers in ascending order number
' through the single-parser method. That method checks the trigger, copies the slice, converts it
' or keeps the raw bytes, and lets a matching dictionary entry replace the result. Parsers are
' added from fields, as ready objects, or from assembly types that implement IBytes解析器. The
' default property reads back the latest result by name. Most exceptions are caught and ignored,
' so a failing step simply leaves that result unset.
Imports System.Math
Imports System.IO
Imports ZENRILIN.神扩展

Namespace ZENRILIN
Partial Public Class 解析转换

    Partial Public Class Bytes解析包

        Public Sub 解析数据(Bts As Byte())
            ' If a parser's trigger rejects this data, clearing first makes it report Nothing
            ' rather than a result left over from earlier data.
            _parsers.遍历(Sub(X) X._解析结果 = Nothing)
            ' Each parser catches its own errors, so only a failure while sorting or iterating
            ' ends the pass early.
            Try
                神扩展.神扩展.排序(Of Bytes解析器)(_parsers, Function(X) X._顺序号, 神扩展.神扩展.排序顺序.升序).遍历(Sub(X)
                                                                                Me.解析数据(X, Bts)
                                                                            End Sub)
            Catch ex As Exception
            End Try
        End Sub

        Public Sub 解析数据(指定解析器 As Bytes解析器, Bts As Byte())
            Try
                Dim Item As Bytes解析器 = 指定解析器
                If Item.不存在 Then Exit Sub
                If Item._触发条件.存在 Then
                    ' The trigger is given the whole array, not the slice, so it can test bytes
                    ' outside the parser's own range.
                    If Item._触发条件(Bts) = False Then Exit Sub
                End If
                ' The slice is taken by start position and length and kept in _原始字节 for both the
                ' conversion and the dictionary lookup.
                Item._原始字节 = Bts.复制数组(Item._字节起始位, Item._字节长度).数组
                If Item._解析方法.不存在 Then
                    Item._解析结果 = Item._原始字节
                Else
                    ' A conversion result is stored as its ToString text. Without a conversion,
                    ' the raw byte array itself becomes the result.
                    Item._解析结果 = Item._解析方法(Item._原始字节).ToString
                End If
                ' A dictionary entry whose 值 is this slice's hex text gives its 值2 as the result.
                If Item._字典.存在 Then
                    If Item._字典.键值列表.Count <> 0 Then
                        Try
                            ' Every entry is checked, so when several match, the last matching
                            ' entry's 值2 is the one kept.
                            Item._字典.键值列表.遍历(Sub(X) If Item._原始字节.到文本 = X.值 Then Item._解析结果 = X.值2)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        Public Function 解析数据(解析器名称 As String, Bts As Byte()) As Bytes解析器
            Dim Item = Me.获取解析器(解析器名称)
            ' An unknown name returns Nothing without running anything.
            If Item.不存在 Then Return Nothing
            ' The same steps as for a parser given by itself.
            Me.解析数据(Item, Bts)
            Return Item
        End Function

        Public Sub 添加解析器(名称 As String, 起始字节位 As Integer, 字节长度 As Integer, 触发条件 As Func(Of Byte(), Boolean), 解析方法 As Func(Of Byte(), Object), Optional 字典 As DORVAZO.TripleEntryCollection(Of Object, Object, Boolean) = Nothing, Optional 顺序号 As UInt32 = 0)
            ' Names must be unique here, but order numbers may repeat.
            If _parsers.包含(Function(X) X._名称 = 名称) Then
                Throw New Exception("添加解析器出错," & 编码转换.分隔符PLUS & 名称 & 编码转换.分隔符PLUS & ",已存在.")
            Else
                _parsers.添加(New Bytes解析器 With {._名称 = 名称, ._字节起始位 = 起始字节位, ._字节长度 = 字节长度, ._解析方法 = 解析方法, ._触发条件 = 触发条件, ._字典 = 字典, ._顺序号 = 顺序号})
            End If
        End Sub

        Public Sub 添加解析器(解析器 As Bytes解析器)
            If _parsers.包含(Function(X) X._名称 = 解析器._名称) Then
                Throw New Exception("添加解析器出错," & 编码转换.分隔符PLUS & 解析器._名称 & 编码转换.分隔符PLUS & ",已存在.")
            Else
                _parsers.添加(解析器)
            End If
        End Sub

        Public Sub 添加解析器(解析器Dll文件路径 As String)
            Try
                If 解析器Dll文件路径.长度 = 0 Then Exit Sub
                Dim Asm = Reflection.Assembly.Load(File.ReadAllBytes(解析器Dll文件路径))
                Dim T = GetType(IBytes解析器)
                Dim Lst = Asm.GetTypes
                For X = 0 To Lst.Length - 1
                    Dim Item = Lst(X)
                    ' Types are matched by interface name alone.
                    If Item.GetInterface(T.Name).不存在 Then Continue For
                    Try
                        ' Each type has its own Try, so a type that cannot be created is skipped
                        ' and the rest still load. These adds do no name check.
                        Me._parsers.添加(Me.从接口创建解析器(神扩展.神扩展.创建实例(Of IBytes解析器)(Item)))
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
        End Sub

        Public Sub 添加解析器(解析器Dll文件数据 As Byte())
            Try
                Dim T = GetType(IBytes解析器)
                Dim Lst = Reflection.Assembly.Load(解析器Dll文件数据).GetTypes
                For X = 0 To Lst.Length - 1
                    Dim Item = Lst(X)
                    If Item.GetInterface(T.Name).不存在 Then Continue For
                    Try
                        Me._parsers.添加(Me.从接口创建解析器(神扩展.神扩展.创建实例(Of IBytes解析器)(Item)))
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
        End Sub

        Public Sub 添加解析器(名称 As String, 起始字节位 As Integer, 字节长度 As Integer, 解析方法 As Func(Of Byte(), Object), Optional 顺序号 As UInt32 = 0)
            If _parsers.包含(Function(X) X._名称 = 名称) Then
                Throw New Exception("添加解析器出错," & 编码转换.分隔符PLUS & 名称 & 编码转换.分隔符PLUS & ",已存在.")
            Else
                ' With no trigger and no dictionary, this parser runs on every array it is given.
                _parsers.添加(New Bytes解析器 With {._名称 = 名称, ._字节起始位 = 起始字节位, ._字节长度 = 字节长度, ._解析方法 = 解析方法, ._触发条件 = Nothing, ._顺序号 = 顺序号})
            End If
        End Sub

        Default Public ReadOnly Property 解析器(解析器名称 As String) As Object
            Get
                ' Returns Nothing both for an unknown name and for a parser whose trigger rejected
                ' the latest data.
                Dim Item = _parsers.其中一个(Function(X) X._名称 = 解析器名称)
                If Item.不存在 Then Return Nothing
                Return Item._解析结果
            End Get
        End Property

    End Class

End Class
End Namespace
