' Delegate types the Control.Invoke wrappers of module 神扩展 (神扩展/神扩展.委托执行与排序.vb) and the fade runners
' hand to Control.Invoke: N Object parameters each, in the form of Action/Func.

Namespace ZENRILIN.神扩展
    ''' <summary>
    ''' Each parameter is Object, so value-type arguments are boxed and the target method casts them
    ''' back itself.
    ''' </summary>
    Public Delegate Sub 委托方法1(p1 As Object)
    Public Delegate Sub 委托方法2(p1 As Object, p2 As Object)
    Public Delegate Sub 委托方法3(p1 As Object, p2 As Object, p3 As Object)
    Public Delegate Sub 委托方法4(p1 As Object, p2 As Object, p3 As Object, p4 As Object)
    Public Delegate Sub 委托方法5(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object)
    ''' <summary>
    ''' The numbering goes from 5 to 7, so no Sub delegate in this file takes exactly six
    ''' parameters.
    ''' </summary>
    Public Delegate Sub 委托方法7(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object)
    Public Delegate Sub 委托方法8(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object, p8 As Object)
    Public Delegate Sub 委托方法9(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object, p8 As Object, p9 As Object)
    Public Delegate Sub 委托方法10(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object, p8 As Object, p9 As Object, p10 As Object)
    Public Delegate Sub 委托方法11(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object, p8 As Object, p9 As Object, p10 As Object, p11 As Object)
    Public Delegate Sub 委托方法12(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object, p8 As Object, p9 As Object, p10 As Object, p11 As Object, p12 As Object)
    Public Delegate Sub 委托方法13(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object, p8 As Object, p9 As Object, p10 As Object, p11 As Object, p12 As Object, p13 As Object)
    Public Delegate Sub 委托方法14(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object, p8 As Object, p9 As Object, p10 As Object, p11 As Object, p12 As Object, p13 As Object, p14 As Object)
    Public Delegate Sub 委托方法15(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object, p8 As Object, p9 As Object, p10 As Object, p11 As Object, p12 As Object, p13 As Object, p14 As Object, p15 As Object)
    ''' <summary>
    ''' This takes a single Object array instead, so any count of values fits. With Control.Invoke
    ''' the array must be wrapped in an outer Object(), or Invoke spreads its items as separate
    ''' arguments.
    ''' </summary>
    Public Delegate Sub 委托方法16(p As Object())
    ''' <summary>
    ''' These returning forms match the Sub forms by parameter count. Their Object result is what
    ''' Control.Invoke hands back to its caller.
    ''' </summary>
    Public Delegate Function 有返回委托方法1(p1 As Object) As Object
    Public Delegate Function 有返回委托方法2(p1 As Object, p2 As Object) As Object
    Public Delegate Function 有返回委托方法3(p1 As Object, p2 As Object, p3 As Object) As Object
    Public Delegate Function 有返回委托方法4(p1 As Object, p2 As Object, p3 As Object, p4 As Object) As Object
    Public Delegate Function 有返回委托方法5(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object) As Object
    ''' <summary>
    ''' As with the Sub forms, the count jumps from 5 to 7, so no returning delegate here takes six
    ''' parameters.
    ''' </summary>
    Public Delegate Function 有返回委托方法7(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object) As Object
    Public Delegate Function 有返回委托方法8(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object, p8 As Object) As Object
    Public Delegate Function 有返回委托方法9(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object, p8 As Object, p9 As Object) As Object
    Public Delegate Function 有返回委托方法10(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object, p8 As Object, p9 As Object, p10 As Object) As Object
    Public Delegate Function 有返回委托方法11(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object, p8 As Object, p9 As Object, p10 As Object, p11 As Object) As Object
    Public Delegate Function 有返回委托方法12(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object, p8 As Object, p9 As Object, p10 As Object, p11 As Object, p12 As Object) As Object
    Public Delegate Function 有返回委托方法13(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object, p8 As Object, p9 As Object, p10 As Object, p11 As Object, p12 As Object, p13 As Object) As Object
    Public Delegate Function 有返回委托方法14(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object, p8 As Object, p9 As Object, p10 As Object, p11 As Object, p12 As Object, p13 As Object, p14 As Object) As Object
    ''' <summary>
    ''' Fifteen is the largest count in this file, and no returning delegate takes an array the way
    ''' 委托方法16 does.
    ''' </summary>
    Public Delegate Function 有返回委托方法15(p1 As Object, p2 As Object, p3 As Object, p4 As Object, p5 As Object, p6 As Object, p7 As Object, p8 As Object, p9 As Object, p10 As Object, p11 As Object, p12 As Object, p13 As Object, p14 As Object, p15 As Object) As Object
End Namespace

Namespace ZENRILIN
    ''' <summary>A parameterless callback run through Control.Invoke.</summary>
    Friend Delegate Sub CompletionHandler()
End Namespace
