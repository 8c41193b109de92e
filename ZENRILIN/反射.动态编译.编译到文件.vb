' Compiles one source string with the VB or C# CodeDom provider, chosen by 当前代码语言, writes the
' output to 文件保存路径, and reports success as a Boolean. It clears 错误信息 and builds the compiler
' options from 编译设置. It then adds the 编译设置.引用 references, compiles, and copies every diagnostic
' into 错误信息. Last, it tries to create an instance from the compiled assembly, passing 实例参数. Set
' 编译设置 and 当前代码语言 before calling.
Imports System.CodeDom.Compiler
Imports System.Reflection
Imports Microsoft.CSharp

Namespace ZENRILIN
Partial Public Class 反射

    Partial Public Class 动态编译     '注意：随着调用函数的增多，本类规定的类型均支持动态调节，用户只需修改“添加引用”模块即可。
#Enable Warning BC42353 ' 此方法返回 Boolean，但其名称的某个部分与 Visual Basic 语言功能相同。若要在此处调用该方法，请使用“[]”。
#Enable Warning BC42353 ' 此方法返回 Boolean，但其名称的某个部分与 Visual Basic 语言功能相同。若要在此处调用该方法，请使用“[]”。
        ''' <summary>
        ''' Returns True only when compilation yields no errors (warnings are allowed), an assembly
        ''' is produced and instance creation does not throw.
        ''' </summary>
        Public Function 编译到文件(ByVal 源码 As String, ByVal 文件保存路径 As String, Optional ByVal 是EXE格式 As Boolean = False) As Boolean
            Try
                ' Clearing first means 错误信息 holds only this call's messages.
                Me.错误信息.Clear()
                Dim codeProvider As Object = Nothing
                Dim compilerParams As CompilerParameters
                Dim 编译器版本 As String = Me.编译设置.编译器版本
                If 编译器版本 IsNot Nothing Then
                    编译器版本 = "" & Me.编译设置.编译器版本
                Else
                    编译器版本 = ""
                End If
                ' The CompilerVersion option goes to the provider constructor, and it is an empty
                ' string when 编译设置.编译器版本 is Nothing.
                Dim 语言选项 = New Dictionary(Of String, String) From {
                    {"CompilerVersion", 编译器版本}
                }
                Select Case 当前代码语言
                    Case 代码语言.VB
                        codeProvider = New VBCodeProvider(语言选项)
                    Case 代码语言.CSharp
                        codeProvider = New CSharpCodeProvider(语言选项)
                    Case Else
                        ' This is caught by the Catch below, so the call returns False with this
                        ' message in 错误信息.
                        Throw New Exception("未定义项目所使用的编程语言，请开发者在【添加引用】模块中定义项目的编程语言。")
                End Select
#Disable Warning BC42016 ' 从“Object”到“String”的转换是隐式转换。
                '实例化CompilerParameters类
                compilerParams = New CompilerParameters()
                With compilerParams
                    .ReferencedAssemblies.Add("")
                    .ReferencedAssemblies.Add("")

                    ' 已包含引用 is checked against the collection as it grows, so a path repeated in
                    ' 引用 is added only once.
                    For Each kvbbb As String In Me.编译设置.引用
                        If Not Me.已包含引用(.ReferencedAssemblies, kvbbb) Then
                            .ReferencedAssemblies.Add(kvbbb)
                        End If
                    Next

                    .GenerateExecutable = False
                    .GenerateInMemory = True
                    .IncludeDebugInformation = Me.编译设置.调试信息
                    ' This later assignment takes effect, so the output kind follows 是EXE格式.
                    .GenerateExecutable = 是EXE格式
                    .MainClass = ""
                    .CompilerOptions = ""
                    .Evidence = AppDomain.CurrentDomain.Evidence
                    .OutputAssembly = 文件保存路径
                End With

                ' The provider is held as Object, so this call is late-bound and its result is
                ' cast back.
                Dim fvb_res As CompilerResults = CType(codeProvider.CompileAssemblyFromSource(compilerParams, 源码), CompilerResults)

                '检测编译错误
                If fvb_res.Errors.Count > 0 Then
                    ' Warnings and errors are both recorded here, even when compilation succeeds.
                    For i As Integer = 0 To fvb_res.Errors.Count - 1
                        Dim err As CompilerError = fvb_res.Errors(i)
                        Me.错误信息.Add(String.Format("", err.Line, err.Column, err.ErrorText))
                    Next
                End If

                ' CompilerResults.Errors also holds warnings; only real errors return False.
                If fvb_res.Errors.HasErrors Then
                    Return False
                End If

                Dim myassembly As Assembly = fvb_res.CompiledAssembly
                If myassembly Is Nothing Then
                    Return False
                End If
                ' The instance itself is never used; the call only has to not throw for True to be
                ' returned. 实例参数 is passed as the sole constructor argument.
                Dim 实例 As Object = myassembly.CreateInstance("", True, BindingFlags.Default, Nothing, New Object() {Me.实例参数}, Nothing, Nothing)
                Return True

            Catch ex As Exception
                ' Any exception, including an undefined language, ends as False, its message is
                ' added, and messages gathered before it stay in 错误信息.
                Me.错误信息.Add(ex.Message)
                Return False
            End Try

        End Function

    End Class

End Class
End Namespace
