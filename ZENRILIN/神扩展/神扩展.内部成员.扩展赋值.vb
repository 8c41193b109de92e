' Sets one field or property of an object by name through reflection. It looks for a
' case-insensitive name match among the instance, static, public and non-public members of the
' object's runtime type. The target option limits the search to fields, to properties, or to both
' with fields checked first. An enum member gets the value's text parsed without regard to case,
' and any other member gets the value converted with Convert.ChangeType.
Imports System.Runtime.CompilerServices
Imports System.Reflection

Namespace ZENRILIN.神扩展
 Partial Public Module 神扩展

#Region "对象扩展"


    ''' <summary>通过反射给对象赋值</summary>
    <Extension>
    Public Function 给内部成员赋值2(ByRef Obj As Object, 字段或属性名称 As String, 要设置的值 As Object, Optional 成员目标 As 成员类型 = 成员类型.所有) As Boolean
        Try
            Dim 子类 As Type = Obj.GetType
            ' IgnoreCase only affects lookups by name, so GetFields and GetProperties still return
            ' every member and case-insensitivity comes from the ToLower comparison below.
            Dim 标记 As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.IgnoreCase
            Select Case 成员目标
                Case 成员类型.所有
                    Dim 字段集合 As FieldInfo() = 子类.GetFields(标记)
                    For i% = 0 To 字段集合.Length - 1
                        Dim 成员项 As FieldInfo = 字段集合(i)
                        ' Both names are lowered with the current culture, and the first field
                        ' whose name matches is the one assigned.
                        If 成员项.Name.ToLower = 字段或属性名称.ToLower Then
                            ' For an enum, the value's text is parsed ignoring case, so "red" sets
                            ' a member named Red; otherwise Convert.ChangeType applies, turning
                            ' the string "5" into 5 for an Integer field.
                            If 成员项.FieldType.IsEnum Then
                                成员项.SetValue(Obj, [Enum].Parse(成员项.FieldType, 要设置的值.ToString, True))
                            Else
                                成员项.SetValue(Obj, Convert.ChangeType(要设置的值, 成员项.FieldType))
                            End If
                            Return True
                        End If
                    Next

                    Dim 属性集合 As PropertyInfo() = 子类.GetProperties(标记)
                    For i% = 0 To 属性集合.Length - 1
                        Dim 成员项 As PropertyInfo = 属性集合(i)
                        ' Properties without a setter are skipped before the name check, so a name
                        ' matching only a getter-only property sets nothing.
                        If 成员项.SetMethod IsNot Nothing Then
                            If 成员项.Name.ToLower = 字段或属性名称.ToLower Then
                                If 成员项.PropertyType.IsEnum Then
                                    成员项.SetValue(Obj, [Enum].Parse(成员项.PropertyType, 要设置的值.ToString, True), Nothing)
                                Else
                                    成员项.SetValue(Obj, Convert.ChangeType(要设置的值, 成员项.PropertyType), Nothing)
                                End If
                                Return True
                            End If
                        End If
                    Next

                Case 成员类型.字段
                    Dim 字段集合 As FieldInfo() = 子类.GetFields(标记)
                    For i% = 0 To 字段集合.Length - 1
                        Dim 成员项 As FieldInfo = 字段集合(i)
                        If 成员项.Name.ToLower = 字段或属性名称.ToLower Then
                            If 成员项.FieldType.IsEnum Then
                                成员项.SetValue(Obj, [Enum].Parse(成员项.FieldType, 要设置的值.ToString, True))
                            Else
                                成员项.SetValue(Obj, Convert.ChangeType(要设置的值, 成员项.FieldType))
                            End If
                            Return True
                        End If
                    Next

                Case 成员类型.属性
                    Dim 属性集合 As PropertyInfo() = 子类.GetProperties(标记)
                    For i% = 0 To 属性集合.Length - 1
                        Dim 成员项 As PropertyInfo = 属性集合(i)
                        If 成员项.SetMethod IsNot Nothing Then
                            If 成员项.Name.ToLower = 字段或属性名称.ToLower Then
                                If 成员项.PropertyType.IsEnum Then
                                    成员项.SetValue(Obj, [Enum].Parse(成员项.PropertyType, 要设置的值.ToString, True), Nothing)
                                Else
                                    成员项.SetValue(Obj, Convert.ChangeType(要设置的值, 成员项.PropertyType), Nothing)
                                End If
                                Return True
                            End If
                        End If
                    Next
            End Select

            Return True
        Catch ex As Exception
            ' A null Obj, enum text that does not parse, a failed conversion or a throwing setter
            ' all end here as False.
            Return False
        End Try

    End Function


#End Region


End Module
End Namespace
