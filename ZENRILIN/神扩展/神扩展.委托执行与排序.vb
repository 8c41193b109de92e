' Provides small form helpers, wrappers that run code on a control's thread through
' Control.Invoke, and a sort that works by index. Each 委托执行 overload wraps the given Action or
' Func in a 委托方法N or 有返回委托方法N delegate and puts the arguments in an Object array. It hands both to
' Control.Invoke, so the code runs synchronously on the thread that owns the control, and the Func
' forms pass back its result. The two 排序 overloads turn each element's key into a Decimal and
' insert (index, key) pairs into an ordered 排序因子 list. They then build the result by reading the
' source back at the stored indices, and they share no state.
Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
    ''' <summary>
    ''' Setting Normal restores a minimized or maximized form; if the form is already Normal, the
    ''' assignment changes nothing.
    ''' </summary>
    Public Sub 还原窗口位置(F As Form)
        F.WindowState = FormWindowState.Normal
    End Sub
    Public Sub 最大化(F As Form)
        F.WindowState = FormWindowState.Maximized
    End Sub
    ''' <summary>
    ''' Disposes at once, so the object must not be used afterwards; passing Nothing throws a
    ''' NullReferenceException on the call.
    ''' </summary>
    Public Sub 释放资源(Obj As IDisposable)
        Obj.Dispose()
    End Sub
    ''' <summary>
    ''' Control.Invoke blocks the calling thread until the action has run on the thread that owns
    ''' C's handle, and any exception the action throws comes back to the caller here.
    ''' </summary>
    Public Sub 委托执行(C As Control, 要委托的方法 As Action)
        C.Invoke(要委托的方法)
    End Sub
    ''' <summary>
    ''' The single Object argument travels as the only element of the Invoke array, reaches the
    ''' lambda as p, and is passed on to an action that is declared to take Object().
    ''' </summary>
    Public Sub 委托执行(C As Control, 要委托的方法 As Action(Of Object()), 参数 As Object)
        C.Invoke(New 委托方法16(Sub(p) 要委托的方法(p)), {参数})
    End Sub
    ''' <summary>
    ''' The same pattern holds for every overload below: Invoke binds array element k to delegate
    ''' parameter k, so the array order must match the lambda's parameter order, and a count
    ''' mismatch fails inside Invoke.
    ''' </summary>
    Public Sub 委托执行(C As Control, 要委托的方法 As Action(Of Object), 参数 As Object)
        C.Invoke(New 委托方法1(Sub(p) 要委托的方法(p)), {参数})
    End Sub
    Public Sub 委托执行(C As Control, 要委托的方法 As Action(Of Object, Object), 参数1 As Object, 参数2 As Object)
        C.Invoke(New 委托方法2(Sub(p1, p2) 要委托的方法(p1, p2)), {参数1, 参数2})
    End Sub
    Public Sub 委托执行(C As Control, 要委托的方法 As Action(Of Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object)
        C.Invoke(New 委托方法3(Sub(p1, p2, p3) 要委托的方法(p1, p2, p3)), {参数1, 参数2, 参数3})
    End Sub
    Public Sub 委托执行(C As Control, 要委托的方法 As Action(Of Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object)
        C.Invoke(New 委托方法4(Sub(p1, p2, p3, p4) 要委托的方法(p1, p2, p3, p4)), {参数1, 参数2, 参数3, 参数4})
    End Sub
    Public Sub 委托执行(C As Control, 要委托的方法 As Action(Of Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object)
        C.Invoke(New 委托方法5(Sub(p1, p2, p3, p4, p5) 要委托的方法(p1, p2, p3, p4, p5)), {参数1, 参数2, 参数3, 参数4, 参数5})
    End Sub
    Public Sub 委托执行(C As Control, 要委托的方法 As Action(Of Object, Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object, 参数6 As Object, 参数7 As Object)
        C.Invoke(New 委托方法7(Sub(p1, p2, p3, p4, p5, p6, p7) 要委托的方法(p1, p2, p3, p4, p5, p6, p7)), {参数1, 参数2, 参数3, 参数4, 参数5, 参数6, 参数7})
    End Sub
    Public Sub 委托执行(C As Control, 要委托的方法 As Action(Of Object, Object, Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object, 参数6 As Object, 参数7 As Object, 参数8 As Object)
        C.Invoke(New 委托方法8(Sub(p1, p2, p3, p4, p5, p6, p7, p8) 要委托的方法(p1, p2, p3, p4, p5, p6, p7, p8)), {参数1, 参数2, 参数3, 参数4, 参数5, 参数6, 参数7, 参数8})
    End Sub
    Public Sub 委托执行(C As Control, 要委托的方法 As Action(Of Object, Object, Object, Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object, 参数6 As Object, 参数7 As Object, 参数8 As Object, 参数9 As Object)
        C.Invoke(New 委托方法9(Sub(p1, p2, p3, p4, p5, p6, p7, p8, p9) 要委托的方法(p1, p2, p3, p4, p5, p6, p7, p8, p9)), {参数1, 参数2, 参数3, 参数4, 参数5, 参数6, 参数7, 参数8, 参数9})
    End Sub
    Public Sub 委托执行(C As Control, 要委托的方法 As Action(Of Object, Object, Object, Object, Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object, 参数6 As Object, 参数7 As Object, 参数8 As Object, 参数9 As Object, 参数10 As Object)
        C.Invoke(New 委托方法10(Sub(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10) 要委托的方法(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10)), {参数1, 参数2, 参数3, 参数4, 参数5, 参数6, 参数7, 参数8, 参数9, 参数10})
    End Sub
    Public Sub 委托执行(C As Control, 要委托的方法 As Action(Of Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object, 参数6 As Object, 参数7 As Object, 参数8 As Object, 参数9 As Object, 参数10 As Object, 参数11 As Object)
        C.Invoke(New 委托方法11(Sub(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11) 要委托的方法(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11)), {参数1, 参数2, 参数3, 参数4, 参数5, 参数6, 参数7, 参数8, 参数9, 参数10, 参数11})
    End Sub
    Public Sub 委托执行(C As Control, 要委托的方法 As Action(Of Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object, 参数6 As Object, 参数7 As Object, 参数8 As Object, 参数9 As Object, 参数10 As Object, 参数11 As Object, 参数12 As Object)
        C.Invoke(New 委托方法12(Sub(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12) 要委托的方法(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12)), {参数1, 参数2, 参数3, 参数4, 参数5, 参数6, 参数7, 参数8, 参数9, 参数10, 参数11, 参数12})
    End Sub
    Public Sub 委托执行(C As Control, 要委托的方法 As Action(Of Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object, 参数6 As Object, 参数7 As Object, 参数8 As Object, 参数9 As Object, 参数10 As Object, 参数11 As Object, 参数12 As Object, 参数13 As Object)
        C.Invoke(New 委托方法13(Sub(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13) 要委托的方法(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13)), {参数1, 参数2, 参数3, 参数4, 参数5, 参数6, 参数7, 参数8, 参数9, 参数10, 参数11, 参数12, 参数13})
    End Sub
    Public Sub 委托执行(C As Control, 要委托的方法 As Action(Of Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object, 参数6 As Object, 参数7 As Object, 参数8 As Object, 参数9 As Object, 参数10 As Object, 参数11 As Object, 参数12 As Object, 参数13 As Object, 参数14 As Object)
        C.Invoke(New 委托方法14(Sub(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13, p14) 要委托的方法(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13, p14)), {参数1, 参数2, 参数3, 参数4, 参数5, 参数6, 参数7, 参数8, 参数9, 参数10, 参数11, 参数12, 参数13, 参数14})
    End Sub
    Public Sub 委托执行(C As Control, 要委托的方法 As Action(Of Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object, 参数6 As Object, 参数7 As Object, 参数8 As Object, 参数9 As Object, 参数10 As Object, 参数11 As Object, 参数12 As Object, 参数13 As Object, 参数14 As Object, 参数15 As Object)
        ' Fifteen arguments is the largest count any Action overload here accepts.
        C.Invoke(New 委托方法15(Sub(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13, p14, p15) 要委托的方法(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13, p14, p15)), {参数1, 参数2, 参数3, 参数4, 参数5, 参数6, 参数7, 参数8, 参数9, 参数10, 参数11, 参数12, 参数13, 参数14, 参数15})
    End Sub
    '有返回值委托-------------------------------------------------------------------  

    Public Function 委托执行(C As Control, 要委托的方法 As Func(Of Object)) As Object
        ' Invoke returns whatever the Func returned, typed as Object, so callers must cast it back
        ' themselves.
        Return C.Invoke(要委托的方法)
    End Function
    Public Function 委托执行(C As Control, 要委托的方法 As Func(Of Object, Object), 参数 As Object) As Object
        ' The wrapper lambda forwards the Func's return value, which is what lets Invoke hand the
        ' result back to this caller.
        Return C.Invoke(New 有返回委托方法1(Function(p) 要委托的方法(p)), {参数})
    End Function
    Public Function 委托执行(C As Control, 要委托的方法 As Func(Of Object, Object, Object), 参数1 As Object, 参数2 As Object) As Object
        Return C.Invoke(New 有返回委托方法2(Function(p1, p2) 要委托的方法(p1, p2)), {参数1, 参数2})
    End Function
    Public Function 委托执行(C As Control, 要委托的方法 As Func(Of Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object) As Object
        Return C.Invoke(New 有返回委托方法3(Function(p1, p2, p3) 要委托的方法(p1, p2, p3)), {参数1, 参数2, 参数3})
    End Function
    Public Function 委托执行(C As Control, 要委托的方法 As Func(Of Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object) As Object
        Return C.Invoke(New 有返回委托方法4(Function(p1, p2, p3, p4) 要委托的方法(p1, p2, p3, p4)), {参数1, 参数2, 参数3, 参数4})
    End Function
    Public Function 委托执行(C As Control, 要委托的方法 As Func(Of Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object) As Object
        Return C.Invoke(New 有返回委托方法5(Function(p1, p2, p3, p4, p5) 要委托的方法(p1, p2, p3, p4, p5)), {参数1, 参数2, 参数3, 参数4, 参数5})
    End Function
    Public Function 委托执行(C As Control, 要委托的方法 As Func(Of Object, Object, Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object, 参数6 As Object, 参数7 As Object) As Object
        Return C.Invoke(New 有返回委托方法7(Function(p1, p2, p3, p4, p5, p6, p7) 要委托的方法(p1, p2, p3, p4, p5, p6, p7)), {参数1, 参数2, 参数3, 参数4, 参数5, 参数6, 参数7})
    End Function
    Public Function 委托执行(C As Control, 要委托的方法 As Func(Of Object, Object, Object, Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object, 参数6 As Object, 参数7 As Object, 参数8 As Object) As Object
        Return C.Invoke(New 有返回委托方法8(Function(p1, p2, p3, p4, p5, p6, p7, p8) 要委托的方法(p1, p2, p3, p4, p5, p6, p7, p8)), {参数1, 参数2, 参数3, 参数4, 参数5, 参数6, 参数7, 参数8})
    End Function
    Public Function 委托执行(C As Control, 要委托的方法 As Func(Of Object, Object, Object, Object, Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object, 参数6 As Object, 参数7 As Object, 参数8 As Object, 参数9 As Object) As Object
        Return C.Invoke(New 有返回委托方法9(Function(p1, p2, p3, p4, p5, p6, p7, p8, p9) 要委托的方法(p1, p2, p3, p4, p5, p6, p7, p8, p9)), {参数1, 参数2, 参数3, 参数4, 参数5, 参数6, 参数7, 参数8, 参数9})
    End Function
    Public Function 委托执行(C As Control, 要委托的方法 As Func(Of Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object, 参数6 As Object, 参数7 As Object, 参数8 As Object, 参数9 As Object, 参数10 As Object) As Object
        Return C.Invoke(New 有返回委托方法10(Function(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10) 要委托的方法(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10)), {参数1, 参数2, 参数3, 参数4, 参数5, 参数6, 参数7, 参数8, 参数9, 参数10})
    End Function
    Public Function 委托执行(C As Control, 要委托的方法 As Func(Of Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object, 参数6 As Object, 参数7 As Object, 参数8 As Object, 参数9 As Object, 参数10 As Object, 参数11 As Object) As Object
        Return C.Invoke(New 有返回委托方法11(Function(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11) 要委托的方法(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11)), {参数1, 参数2, 参数3, 参数4, 参数5, 参数6, 参数7, 参数8, 参数9, 参数10, 参数11})
    End Function
    Public Function 委托执行(C As Control, 要委托的方法 As Func(Of Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object, 参数6 As Object, 参数7 As Object, 参数8 As Object, 参数9 As Object, 参数10 As Object, 参数11 As Object, 参数12 As Object) As Object
        Return C.Invoke(New 有返回委托方法12(Function(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12) 要委托的方法(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12)), {参数1, 参数2, 参数3, 参数4, 参数5, 参数6, 参数7, 参数8, 参数9, 参数10, 参数11, 参数12})
    End Function
    Public Function 委托执行(C As Control, 要委托的方法 As Func(Of Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object, 参数6 As Object, 参数7 As Object, 参数8 As Object, 参数9 As Object, 参数10 As Object, 参数11 As Object, 参数12 As Object, 参数13 As Object) As Object
        Return C.Invoke(New 有返回委托方法13(Function(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13) 要委托的方法(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13)), {参数1, 参数2, 参数3, 参数4, 参数5, 参数6, 参数7, 参数8, 参数9, 参数10, 参数11, 参数12, 参数13})
    End Function
    Public Function 委托执行(C As Control, 要委托的方法 As Func(Of Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object, 参数6 As Object, 参数7 As Object, 参数8 As Object, 参数9 As Object, 参数10 As Object, 参数11 As Object, 参数12 As Object, 参数13 As Object, 参数14 As Object) As Object
        Return C.Invoke(New 有返回委托方法14(Function(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13, p14) 要委托的方法(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13, p14)), {参数1, 参数2, 参数3, 参数4, 参数5, 参数6, 参数7, 参数8, 参数9, 参数10, 参数11, 参数12, 参数13, 参数14})
    End Function
    Public Function 委托执行(C As Control, 要委托的方法 As Func(Of Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object, Object), 参数1 As Object, 参数2 As Object, 参数3 As Object, 参数4 As Object, 参数5 As Object, 参数6 As Object, 参数7 As Object, 参数8 As Object, 参数9 As Object, 参数10 As Object, 参数11 As Object, 参数12 As Object, 参数13 As Object, 参数14 As Object, 参数15 As Object) As Object
        Return C.Invoke(New 有返回委托方法15(Function(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13, p14, p15) 要委托的方法(p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12, p13, p14, p15)), {参数1, 参数2, 参数3, 参数4, 参数5, 参数6, 参数7, 参数8, 参数9, 参数10, 参数11, 参数12, 参数13, 参数14, 参数15})
    End Function


    ''' <summary>
    ''' Returns a new list and leaves the input collection untouched. The work is quadratic, because
    ''' each element scans the queue for its place, and keys must be a String, a Date or another
    ''' value type.
    ''' </summary>
    Public Function 排序(Of T)(排序对象 As ICollection(Of T), 排序依据 As Func(Of T, Object), Optional 排序方式 As 排序顺序 = 排序顺序.升序) As List(Of T)
        ' Holds (source index, numeric key) pairs, kept in final sorted order after every
        ' insertion.
        Dim 排序队列 As New List(Of 排序因子)
        If 排序对象.Count = 0 Then Return New List(Of T)
        ' Even a single element is copied into a new list, so the caller always gets a list
        ' separate from the input.
        If 排序对象.Count = 1 Then Return New List(Of T) From {排序对象(0)}
        '长度大于2的时候才需要排序，长度为0或者1的时候直接返回初始值
        For i = 0 To 排序对象.Count - 1
            ' ICollection(Of T) has no default property, so the index resolves through the query
            ' indexer, ElementAtOrDefault.
            Dim 当前数据 = 排序依据(排序对象(i)) '获取待排序数据
            Dim 当前数据数值 As Decimal = Nothing
            ' Types are compared by full name; a key of Nothing throws a NullReferenceException at
            ' this GetType call, before any type test.
            Dim 类型 = 当前数据.GetType.ToString
            ' A String is converted by implicit late-bound conversion, so "42" becomes 42 and
            ' non-numeric text throws an InvalidCastException. A Date becomes its Ticks, so later
            ' dates compare larger, and other value types go through CType, where a value outside
            ' Decimal range overflows.
            If 类型 = "System.String" Then
                当前数据数值 = 当前数据
            ElseIf TypeOf 当前数据 Is Date Then
                当前数据数值 = CDate(当前数据).Ticks
            ElseIf 当前数据.GetType.IsValueType Then
                当前数据数值 = CType(当前数据, Decimal)
            Else
                ' Any reference-type key other than String ends the whole sort here, and no
                ' partial result is returned.
                Throw New Exception("数据类型不正确")
            End If
            ' Records whether the key was placed inside the queue; if it was not, it belongs at
            ' the end.
            Dim b As Boolean = False
            For j = 0 To 排序队列.Count - 1
                ' Ascending order inserts before the first entry whose key is greater than or
                ' equal to the current one, so equal keys end up in reverse input order. With keys
                ' 3,1,3: i=0 gives [0:3], i=1 gives [1:1,0:3], and i=2 fails 3<=1 but matches
                ' 3<=3, giving [1:1,2:3,0:3], so the output indices are 1,2,0.
                Select Case 排序方式
                    Case 排序顺序.升序
                        If 当前数据数值 <= 排序队列(j).数值 Then
                            排序队列.Insert(j, New 排序因子(i, 当前数据数值)) : b = True : Exit For
                        End If
                    Case 排序顺序.降序
                        ' Descending order mirrors this: the key goes before the first entry that
                        ' is less than or equal to it, which again puts later duplicates first.
                        If 当前数据数值 >= 排序队列(j).数值 Then
                            排序队列.Insert(j, New 排序因子(i, 当前数据数值)) : b = True : Exit For
                        End If
                End Select
            Next
            ' Reached when the queue is empty or when every existing key ranks ahead of the
            ' current one.
            If Not b Then 排序队列.Add(New 排序因子(i, 当前数据数值))
        Next
        Dim R As New List(Of T)
        For i = 0 To 排序队列.Count - 1
            ' Elements are fetched from the original collection by stored index, so the result
            ' holds the same element references in sorted order.
            R.Add(排序对象(排序队列(i).序号))
        Next
        Return R
    End Function
    ''' <summary>
    ''' Runs the same algorithm over a non-generic collection. Each element is cast to T, which is
    ''' constrained to ICollection, so the items must themselves be collections, and the key
    ''' selector receives them as T.
    ''' </summary>
    Public Function 排序(Of T As ICollection)(排序对象 As ICollection, 排序依据 As Func(Of T, Object), Optional 排序方式 As 排序顺序 = 排序顺序.升序) As List(Of T)
        Dim 排序队列 As New List(Of 排序因子)
        If 排序对象.Count = 0 Then Return New List(Of T)
        ' Cast(Of Object) enumerates the source, and the trailing index goes through the query
        ' indexer; the Object converts to T implicitly when it is added.
        If 排序对象.Count = 1 Then Return New List(Of T) From {排序对象.Cast(Of Object)()(0)}
        '长度大于2的时候才需要排序，长度为0或者1的时候直接返回初始值
        For i = 0 To 排序对象.Count - 1
            ' Every index creates a new Cast sequence over the collection, so each element read
            ' may walk the collection on top of the quadratic insertion.
            Dim 当前数据 = 排序依据(CType(排序对象.Cast(Of Object)()(i), T)) '获取待排序数据
            ' Only value-type and String keys pass this check.
            If Not 当前数据.GetType.IsValueType AndAlso Not TypeOf 当前数据 Is String Then Throw New Exception("数据类型不正确")
            Dim 当前数据数值 As Decimal = Nothing
            Dim 类型 = 当前数据.GetType.ToString
            If 类型 = "System.String" Then
                当前数据数值 = 当前数据
            ElseIf TypeOf 当前数据 Is Date Then
                当前数据数值 = CDate(当前数据).Ticks
            ElseIf 当前数据.GetType.IsValueType Then
                当前数据数值 = CType(当前数据, Decimal)
            Else
                Throw New Exception("数据类型不正确")
            End If
            Dim b As Boolean = False
            For j = 0 To 排序队列.Count - 1
                ' The tie handling matches the generic overload: in either direction an equal key
                ' is inserted ahead of the earlier ones.
                Select Case 排序方式
                    Case 排序顺序.升序
                        If 当前数据数值 <= 排序队列(j).数值 Then
                            排序队列.Insert(j, New 排序因子(i, 当前数据数值)) : b = True : Exit For
                        End If
                    Case 排序顺序.降序
                        If 当前数据数值 >= 排序队列(j).数值 Then
                            排序队列.Insert(j, New 排序因子(i, 当前数据数值)) : b = True : Exit For
                        End If
                End Select
            Next
            If Not b Then 排序队列.Add(New 排序因子(i, 当前数据数值))
        Next
        Dim R As New List(Of T)
        For i = 0 To 排序队列.Count - 1
            ' Each element comes from a new Cast enumeration at the stored index and converts to T
            ' as it is added.
            R.Add(排序对象.Cast(Of Object)()(排序队列(i).序号))
        Next
        Return R
    End Function


End Module
End Namespace
