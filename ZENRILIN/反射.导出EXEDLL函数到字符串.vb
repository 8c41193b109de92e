' Loads an assembly from a path, or takes one already supplied, and walks its types to build a
' text listing of class names and their declared member names. DumpExports drives the run: for
' each class it may write the class's own name line, then calls AppendMembers to add one line per
' member. IsModuleFile and MatchesKnownName filter both type and member names. After the walk, the
' lines are split, filtered, sorted and optionally reshaped according to the _showNonPublic and
' _pathMode fields before being joined into one string.
Imports System.Reflection
Imports System.Runtime.InteropServices

Namespace ZENRILIN
Partial Public Class 反射

#Region "导出EXEDLL函数到字符串"

    Partial Public Class 导出EXEDLL函数到字符串
        Implements IDisposable

        ''' <summary>
        ''' When True, AppendMembers adds the NonPublic binding flag, so private and other
        ''' non-public members are listed as well.
        ''' </summary>
        Private _showNonPublic As Boolean
        ''' <summary>
        ''' Only the value 使用TAB字符保留最后一级 changes the output; any other value leaves the sorted lines
        ''' as built.
        ''' </summary>
        Private _pathMode As 分级路径方式

        ''' <summary>
        ''' Uses the path b程序集 only when e反射程序集 is Nothing. Any failure is rethrown as a plain
        ''' Exception carrying just the original message, not the original exception object.
        ''' </summary>
        Private Function DumpExports(b程序集 As String, Optional e反射程序集 As System.Reflection.Assembly = Nothing) As String
            Dim 结果 As String = Nothing
            Dim 行列表 As List(Of String)
            Dim 集合列表 As List(Of String)
            Dim 反射程序集 As System.Reflection.Assembly
            Dim sb字符串 As System.Text.StringBuilder
            Dim w循环的类型 As System.Type
            Dim 取类型列表() As System.Type
            Dim 分割行() As String
            Dim 施放_获取方法子 As Integer
            Dim 施放_获取方法子遍历函数路径 As String
            Dim 施放_重命名 As Integer
            Dim 施放_重命名遍历函数路径 As String
            Dim 施放_添加 As Integer
            Dim 施放_属性添加子1 As Integer
            Dim 施放_属性添加子1分割 As String()
            Dim 施放_属性添加子1取下标 As Integer

            行列表 = New List(Of String)
            Try
                sb字符串 = New System.Text.StringBuilder
                反射程序集 = Nothing
                ' A supplied assembly takes precedence, and the path argument is then ignored.
                If e反射程序集 Is Nothing Then
                    反射程序集 = System.Reflection.Assembly.LoadFrom(b程序集)
                Else
                    反射程序集 = e反射程序集
                End If
                取类型列表 = 反射程序集.GetTypes
                施放_获取方法子 = 0
                ' GetTypes throws if any type in the assembly cannot be loaded, and that lands in
                ' the outer Catch.
                While 施放_获取方法子 < 取类型列表.Length
                    w循环的类型 = 取类型列表(施放_获取方法子)
                    ' Structures, interfaces and enums are skipped entirely; only classes are
                    ' listed.
                    If w循环的类型.IsClass Then
                        ' The class's own line is written only if both filters pass, but its
                        ' members are still appended below either way.
                        If IsModuleFile(w循环的类型.Name) AndAlso Not MatchesKnownName(w循环的类型.Name) Then
                            sb字符串.AppendLine(w循环的类型.FullName.Replace(IntConstOps.DecodeString(510, IntConstOps.Table), IntConstOps.DecodeString(516, IntConstOps.Table)))
                        End If
                        ' Member lines are added directly after the class line, so each class and
                        ' its members stay grouped before sorting.
                        AppendMembers(w循环的类型, sb字符串)
                    End If

                    施放_获取方法子 += 1
                End While

                分割行 = sb字符串.ToString.Replace(IntConstOps.DecodeString(522, IntConstOps.Table), "").Replace(IntConstOps.DecodeString(384, IntConstOps.Table), IntConstOps.DecodeString(516, IntConstOps.Table)).Replace(IntConstOps.DecodeString(528, IntConstOps.Table), "").Split(New Char() {vbCr})
                行列表.AddRange(分割行)
                集合列表 = New List(Of String)

                ' Keeps every split line that lacks one decoded marker; lines containing the
                ' marker are dropped from the result.
                For 施放_获取方法子 = 0 To 行列表.Count - 1
                    施放_获取方法子遍历函数路径 = 行列表(施放_获取方法子)
                    If Not 施放_获取方法子遍历函数路径.Contains(IntConstOps.DecodeString(29788, IntConstOps.Table)) Then
                        集合列表.Add(施放_获取方法子遍历函数路径)
                    End If
                Next

                For 施放_重命名 = 0 To 行列表.Count - 1
                    施放_重命名遍历函数路径 = 行列表(施放_重命名)
                    If Not 施放_重命名遍历函数路径.Contains(IntConstOps.DecodeString(29788, IntConstOps.Table)) Then
                        If Not 集合列表.Contains(施放_重命名遍历函数路径) Then
                            For 施放_添加 = 0 To 集合列表.Count - 1
                                If 施放_重命名遍历函数路径.StartsWith(集合列表(施放_添加)) Then
                                    集合列表.Insert(施放_添加, 施放_重命名遍历函数路径)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Next

                集合列表.Sort()
                集合列表.RemoveAt(0)

                ' This runs on the list after it has been sorted and its first sorted entry
                ' removed; if the list is empty at that point, RemoveAt raises an error that the
                ' outer Catch rewraps.
                If _pathMode = 分级路径方式.使用TAB字符保留最后一级 Then
                    For 施放_属性添加子1 = 0 To 集合列表.Count - 1
                        施放_属性添加子1分割 = 集合列表(施放_属性添加子1).Split(New Char() {"."c})
                        施放_属性添加子1取下标 = 施放_属性添加子1分割.Length - 2
                        ' Example: "A.B.C" splits into 3 parts, giving depth 1 and the last part
                        ' "C". A single-part "A" would give -1, so it is clamped to 0.
                        If 施放_属性添加子1取下标 < 0 Then
                            施放_属性添加子1取下标 = 0
                        End If
                        集合列表(施放_属性添加子1) = 施放_属性添加子1取下标 & IntConstOps.DecodeString(566, IntConstOps.Table) & 施放_属性添加子1分割(施放_属性添加子1分割.Length - 1)
                    Next
                End If

                结果 = Join(集合列表.ToArray, IntConstOps.DecodeString(572, IntConstOps.Table))

            Catch a空类型 As Exception
                ' The new exception does not set InnerException, so the original stack trace is
                ' lost.
                Throw New Exception("反射.导出字符串失败。发生原因：" & a空类型.Message)
            End Try
            Return 结果
        End Function

        ''' <summary>
        ''' Returns False for one exact decoded name, and False for any name containing a decoded
        ''' substring; every other name returns True.
        ''' </summary>
        Private Function IsModuleFile(b类型路径 As String) As Boolean
            Try
                If b类型路径 = IntConstOps.DecodeString(29836, IntConstOps.Table) Then
                    Return False
                End If
                Return Not b类型路径.Contains(IntConstOps.DecodeString(29848, IntConstOps.Table))
            Catch ex As Exception
                ' A Nothing name makes Contains throw, so it ends up here and counts as passing.
                Return True
            End Try
        End Function

        ''' <summary>
        ''' True when the lowercased input starts with any of five decoded prefixes. Only the input
        ''' is lowercased, so the prefixes are compared exactly as decoded.
        ''' </summary>
        Private Function MatchesKnownName(b内容 As String) As Boolean
            Dim z艮 As Integer
            Dim z名称 As String
            Try
                Dim z名称列表() As String = {IntConstOps.DecodeString(730, IntConstOps.Table), IntConstOps.DecodeString(742, IntConstOps.Table), IntConstOps.DecodeString(754, IntConstOps.Table), IntConstOps.DecodeString(766, IntConstOps.Table), IntConstOps.DecodeString(784, IntConstOps.Table)}
                For z艮 = 0 To z名称列表.Length - 1
                    z名称 = z名称列表(z艮)
                    If b内容.ToLower.StartsWith(z名称) Then
                        Return True
                    End If
                Next
                Return False
            Catch ex As Exception
                ' A Nothing input throws on ToLower and so returns False.
                Return False
            End Try
        End Function

        Private Sub AppendMembers(b循环类型 As System.Type, b字符串 As System.Text.StringBuilder)
            Dim z遍历函数 As System.Reflection.MemberInfo()
            Dim n内容 As String

            ' Types whose lowercased full name ends with a decoded suffix contribute no member
            ' lines.
            If b循环类型.FullName.ToLower.EndsWith(IntConstOps.DecodeString(790, IntConstOps.Table)) Then
                Return
            End If

            z遍历函数 = Nothing
            If _showNonPublic = True Then
                ' DeclaredOnly excludes inherited members. Instance and Static together include
                ' both kinds of member.
                z遍历函数 = b循环类型.GetMembers(System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.DeclaredOnly Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
            Else
                z遍历函数 = b循环类型.GetMembers(System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.DeclaredOnly Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public)
            End If

            For Each z遍历函数路径 As System.Reflection.MemberInfo In z遍历函数
                ' Errors on a single member are swallowed, so one bad member does not stop the
                ' rest from being listed.
                Try
                    ' Compares the enum name of MemberType as text, excluding one member kind
                    ' named by a decoded string.
                    If z遍历函数路径.MemberType.ToString <> IntConstOps.DecodeString(810, IntConstOps.Table) Then
                        If z遍历函数路径.Name.Trim.Length <> 0 Then
                            If Not MatchesKnownName(z遍历函数路径.Name) Then
                                If IsModuleFile(z遍历函数路径.Name) Then
                                    ' Builds the type's full name plus a decoded separator plus
                                    ' the member name, then normalises two decoded substrings to
                                    ' that separator and strips a third.
                                    n内容 = b循环类型.FullName & IntConstOps.DecodeString(384, IntConstOps.Table) & z遍历函数路径.Name
                                    n内容 = n内容.Replace(IntConstOps.DecodeString(510, IntConstOps.Table), IntConstOps.DecodeString(384, IntConstOps.Table)).Replace(IntConstOps.DecodeString(516, IntConstOps.Table), IntConstOps.DecodeString(384, IntConstOps.Table)).Replace(IntConstOps.DecodeString(528, IntConstOps.Table), "")
                                    b字符串.AppendLine(n内容)
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
        End Sub

    End Class

#End Region

End Class
End Namespace
