' Compiles the text in 源代码 in memory with the Visual Basic or C# CodeDOM provider, picked by
' 当前代码语言 and configured from 编译设置. It then creates an object from the compiled assembly and calls
' a method on it. Before compiling, the source is rebuilt as a list of lines: lines passing the
' first prefix test come first, then a fixed block for the language, then the remaining lines in
' their original order, then a closing line. Compile errors are written into 错误信息, which each run
' clears first.
Imports System.CodeDom.Compiler
Imports System.Reflection

Namespace ZENRILIN
    Partial Public Class 反射
        Partial Public Class 动态编译
            ''' <summary>
            ''' Returns the value of the method named by 函数名称 on the new instance, called with 传递参数.
            ''' </summary>
            Private Function CompileAndInvoke() As Object
                Dim 结果 As Object = Nothing
                Dim 编译器版本 As String
                Dim 代码提供程序 As Object = Nothing
                Dim 编译参数 As CompilerParameters
                Dim 编译器参数 As List(Of String) = Nothing
                Dim 编译结果 As CompilerResults
                Dim 类引用 As Assembly = Nothing
                Dim 类实例 As Object
                Dim 类函数 As MethodInfo
                Try
                    ' Clearing first means 错误信息 holds only the compile errors from this run.
                    Me.错误信息.Clear()
                    编译器版本 = Me.编译设置.编译器版本
                    ' A Nothing version becomes an empty string, so the provider option value is
                    ' never Nothing; otherwise the version is concatenated after a literal.
                    If 编译器版本 Is Nothing Then
                        编译器版本 = ""
                    Else
                        编译器版本 = "" & Me.编译设置.编译器版本
                    End If
                    ' This single-entry dictionary is handed to whichever provider constructor is
                    ' chosen below.
                    Dim 编译选项 As New Dictionary(Of String, String)
                    编译选项.Add("", 编译器版本)
                    Select Case Me.当前代码语言
                        Case 代码语言.VB
                            代码提供程序 = New Microsoft.VisualBasic.VBCodeProvider(编译选项)
                        Case 代码语言.CSharp
                            代码提供程序 = New Microsoft.CSharp.CSharpCodeProvider(编译选项)
                        Case Else
                            ' An unsupported language throws here, so the Catch turns it into a
                            ' Nothing result.
                            Throw New Exception("")
                    End Select
                    编译参数 = New CompilerParameters
                    With 编译参数
                        ' Two fixed references go in before the configured ones, so 已包含引用 also
                        ' checks configured entries against these.
                        .ReferencedAssemblies.Add("")
                        .ReferencedAssemblies.Add("")
                        For Each 引用 As String In Me.编译设置.引用
                            If Not Me.已包含引用(.ReferencedAssemblies, 引用) Then
                                .ReferencedAssemblies.Add(引用)
                            End If
                        Next
                        ' A library kept in memory lets CompiledAssembly be used directly, without
                        ' a file path.
                        .GenerateExecutable = False
                        .GenerateInMemory = True
                        ' Only debug information depends on 编译设置; every other option here is
                        ' fixed.
                        .IncludeDebugInformation = Me.编译设置.调试信息
                        .MainClass = ""
                        .CompilerOptions = ""
                        .Evidence = AppDomain.CurrentDomain.Evidence
                    End With
                    编译器参数 = New List(Of String)
                    With 编译器参数
                        Select Case Me.当前代码语言
                            Case 代码语言.VB
                                ' Each piece split on ControlChars.Cr is one line; Trim in the
                                ' next step removes any leftover line feed before the tests.
                                For Each 行 As String In Me.源代码.Replace("", "").Split(ControlChars.Cr)
                                    ' The lowercased, trimmed copy is used only for the tests, and
                                    ' the untouched original line is what gets added.
                                    Dim 小写行 As String = 行.Trim().ToLower()
                                    If 小写行.StartsWith("") Then
                                        ' This test looks only at the text after the first eight
                                        ' characters, which the prefix test already covered. The
                                        ' C# branch skips six characters instead.
                                        If Not 小写行.Substring(8).Contains("") Then
                                            .Add(行)
                                        End If
                                    End If
                                Next
                            Case 代码语言.CSharp
                                For Each 行 As String In Me.源代码.Replace("", "").Split(ControlChars.Cr)
                                    Dim 小写行 As String = 行.Trim().ToLower()
                                    If 小写行.StartsWith("") Then
                                        If Not 小写行.Substring(6).Contains("") Then
                                            .Add(行)
                                        End If
                                    End If
                                Next
                        End Select
                        ' The VB block adds twelve fixed lines and the C# block fourteen, placed
                        ' after the lifted lines and before the body.
                        Select Case Me.当前代码语言
                            Case 代码语言.VB
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                            Case 代码语言.CSharp
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                        End Select
                        ' The source is split again from scratch, so this pass is independent of
                        ' the first one and keeps the original line order.
                        Dim 代码行 As String() = Me.源代码.Replace("", "").Split(ControlChars.Cr)
                        For 序号 As Integer = 0 To 代码行.Length - 1
                            Dim 小写行 As String = 代码行(序号).Trim().ToLower()
                            If Not 小写行.StartsWith("") Then
                                If Not 小写行.StartsWith("") Then
                                    .Add(代码行(序号))
                                End If
                            End If
                        Next
                        ' The closing line differs by language and carries its own space and CRLF
                        ' prefix.
                        .Add(" " & vbCr & vbLf & If(Me.当前代码语言 = 代码语言.VB, "", ""))
                    End With
                    编译结果 = 代码提供程序.CompileAssemblyFromSource(编译参数, Join(编译器参数.ToArray(), " " & vbCr & vbLf))
                    ' A nonzero count converts to True. The collection has no IsWarning filter, so
                    ' warnings are listed as well.
                    If 编译结果.Errors.Count Then
                        For num As Integer = 0 To 编译结果.Errors.Count - 1
                            Dim cerror As CompilerError = 编译结果.Errors(num)
                            Me.错误信息.Add(String.Format("", cerror.Line, cerror.Column, cerror.ErrorText))
                        Next
                    End If
                    类引用 = 编译结果.CompiledAssembly
                    ' The type is looked up by name ignoring case, with 实例参数 as its only
                    ' constructor argument. The method is then found by 函数名称, also ignoring case,
                    ' among public and non-public instance methods.
                    If 类引用 IsNot Nothing Then
                        类实例 = 类引用.CreateInstance("", True, BindingFlags.Default, Nothing, New Object() {Me.实例参数}, Nothing, Nothing)
                        类函数 = 类实例.GetType().GetMethod(函数名称, BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
                        ' A missing method yields Nothing rather than an error entry.
                        If 类函数 IsNot Nothing Then
                            结果 = 类函数.Invoke(类实例, 传递参数)
                        Else
                            结果 = Nothing
                        End If
                    Else
                        结果 = Nothing
                    End If
                Catch ex As Exception
                    ' Runtime exceptions go only to the console and are never added to 错误信息.
                    Console.WriteLine(ex.Message & " " & vbCr & vbLf & ex.StackTrace)
                    结果 = Nothing
                End Try
                ' Nothing comes back both on any failure and when the method itself returns
                ' Nothing. Callers must check 错误信息 for compile errors and cannot detect other
                ' failures here.
                Return 结果
            End Function
        End Class
    End Class
End Namespace
