Imports System.CodeDom.Compiler

Namespace ZENRILIN
Partial Public Class 反射

    ''' <summary>
    ''' The state the two compile routines of 动态编译 read (反射.动态编译.编译到文件.vb 编译到文件, 反射.动态编译.vb CompileAndInvoke):
    ''' language, compiler settings, the error list, the constructor argument and the method to call.
    ''' </summary>
    Partial Public Class 动态编译

        ''' <summary>源代码的编程语言</summary>
        Public Enum 代码语言 As Integer
            未定义 = 0
            VB = 1
            CSharp = 2
        End Enum

        ''' <summary>编译器版本、引用和调试信息</summary>
        Public Class 编译设置类
            ''' <summary>如 "v4.0"；Nothing 时由编译器自选</summary>
            Public 编译器版本 As String
            ''' <summary>要引用的程序集 (文件名或路径)</summary>
            Public ReadOnly 引用 As New List(Of String)
            Public 调试信息 As Boolean
        End Class

        Public 当前代码语言 As 代码语言
        Public ReadOnly 编译设置 As New 编译设置类
        ''' <summary>上一次编译的错误和警告</summary>
        Public ReadOnly 错误信息 As New List(Of String)
        ''' <summary>创建编译出的实例时传给构造函数的参数</summary>
        Public 实例参数 As Object
        Public 源代码 As String
        Public 函数名称 As String
        Public 传递参数 As Object()

        ''' <summary>引用列表中已有同名程序集 (不分大小写，只比较文件名)</summary>
        Private Function 已包含引用(引用列表 As Specialized.StringCollection, 引用 As String) As Boolean
            Dim 名称 = IO.Path.GetFileName(引用)
            Return 引用列表.Cast(Of String)().Any(Function(x) String.Equals(IO.Path.GetFileName(x), 名称, StringComparison.OrdinalIgnoreCase))
        End Function

    End Class

End Class
End Namespace
