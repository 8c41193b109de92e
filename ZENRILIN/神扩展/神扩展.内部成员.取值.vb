' Reads and writes the fields or properties of any object by name through reflection. Both
' functions use the same binding flags, which cover public, non-public, instance and static
' members. With 所有 they search fields first and properties second, so a field wins over a property
' of the same name. Names are compared with exact, case-sensitive string equality. Failures are
' swallowed: the setter reports False and the getter returns Nothing.
#Region "Imports"
Imports System.Runtime.CompilerServices
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Reflection
Imports ZENRILIN.神Data

#End Region
Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
#Region "内部成员"
    ''' <summary>
    ''' Converts 调用方法 to the member's type before assigning it. For an enum member the value's text
    ''' is parsed case-insensitively, so "red" sets Color.Red. Otherwise Convert.ChangeType is used,
    ''' so "42" becomes 42 for an Integer field. A null Obj, a failed conversion or a failed
    ''' assignment all land in the Catch and give False.
    ''' </summary>
    Private Function TrySetInternalMember(ByRef Obj As Object, ByVal 定义名称 As Object, 调用方法 As Object, Optional 自动更改参数 As 成员类型 = 成员类型.所有) As Boolean

        ' IgnoreCase only affects lookups by name; since members are enumerated and compared with
        ' =, matching here stays case-sensitive.
        Dim Org As BindingFlags = BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic '记录系统默认组合

        Try
            Dim Types As Type = Obj.GetType
            Dim 成员类型_ As 成员类型 = 自动更改参数

            Select Case 成员类型_

                Case 成员类型.所有
                    Dim Infomations As FieldInfo() = Types.GetFields(Org)
                    For Each itm As FieldInfo In Infomations
                        If itm.Name.ToString = 定义名称.ToString Then
                            If itm.FieldType.IsEnum Then
                                itm.SetValue(Obj, [Enum].Parse(itm.FieldType, CStr(调用方法), True))
                            Else
                                itm.SetValue(Obj, Convert.ChangeType(调用方法, itm.FieldType))
                            End If
                            Return True
                        End If
                    Next
                    Dim Infomations2 As PropertyInfo() = Types.GetProperties(Org)
                    For Each itm2 As PropertyInfo In Infomations2
                        ' GetSetMethod without arguments returns only a public setter, so
                        ' properties that are read-only or have a non-public setter are passed
                        ' over even though the flags list them.
                        If itm2.GetSetMethod IsNot Nothing Then
                            If itm2.Name.ToString = 定义名称.ToString Then
                                If itm2.PropertyType.IsEnum Then
                                    itm2.SetValue(Obj, [Enum].Parse(itm2.PropertyType, CStr(调用方法), True), Nothing)
                                Else
                                    itm2.SetValue(Obj, Convert.ChangeType(调用方法, itm2.PropertyType), Nothing)
                                End If
                                Return True
                            End If
                        End If
                    Next


                Case 成员类型.字段
                    Dim Infomations As FieldInfo() = Types.GetFields(Org)
                    For Each itm As FieldInfo In Infomations
                        If itm.Name.ToString = 定义名称.ToString Then
                            If itm.FieldType.IsEnum Then
                                itm.SetValue(Obj, [Enum].Parse(itm.FieldType, CStr(调用方法), True))
                            Else
                                itm.SetValue(Obj, Convert.ChangeType(调用方法, itm.FieldType))
                            End If
                            Return True
                        End If
                    Next

                ' Unlike the 所有 branch, fields are not considered here.
                Case 成员类型.属性
                    Dim Infomations2 As PropertyInfo() = Types.GetProperties(Org)
                    For Each itm2 As PropertyInfo In Infomations2
                        If itm2.GetSetMethod IsNot Nothing Then
                            If itm2.Name.ToString = 定义名称.ToString Then
                                If itm2.PropertyType.IsEnum Then
                                    itm2.SetValue(Obj, [Enum].Parse(itm2.PropertyType, CStr(调用方法), True), Nothing)
                                Else
                                    itm2.SetValue(Obj, Convert.ChangeType(调用方法, itm2.PropertyType), Nothing)
                                End If
                                Return True
                            End If
                        End If
                    Next

            End Select

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 通过字段或者属性定义获取其值
    ''' </summary>
    ''' <typeparam name="T">类的定义名称</typeparam>
    ''' <param name="Obj">类的实例化对象</param>
    ''' <param name="字段或属性名称">字段或属性定义名称</param>
    ''' <param name="成员目标">成员目标类型</param>
    Public Function 获取内部成员值(Of T As Class)(ByVal Obj As T, ByVal 字段或属性名称 As String, Optional ByVal 成员目标 As 成员类型 = 成员类型.所有) As Object
        Dim 组合_ As System.Reflection.BindingFlags = BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic '记录系统默认组合

        Try
            Dim 类对象_ As Type = Obj.GetType
            Select Case 成员目标
                Case 成员类型.所有
                    Dim 成员信息_ As FieldInfo() = 类对象_.GetFields(组合_)
                    For Each 信息_ As FieldInfo In 成员信息_
                        ' GetValue takes Obj even for static fields, where the instance is simply
                        ' ignored.
                        If 信息_.Name.ToString = 字段或属性名称.ToString Then Return 信息_.GetValue(Obj)
                    Next
                    ' Properties are searched only after no field matched; an indexed property
                    ' would throw on GetValue with Nothing as the index and fall into the Catch.
                    Dim 成员信息1_ As PropertyInfo() = 类对象_.GetProperties(组合_)
                    For Each 信息1_ As PropertyInfo In 成员信息1_
                        If 信息1_.Name.ToString = 字段或属性名称.ToString Then Return 信息1_.GetValue(Obj, Nothing)
                    Next

                Case 成员类型.字段
                    Dim 成员信息_ As FieldInfo() = 类对象_.GetFields(组合_)
                    For Each 信息_ As FieldInfo In 成员信息_
                        If 信息_.Name.ToString = 字段或属性名称.ToString Then Return 信息_.GetValue(Obj)
                    Next

                Case 成员类型.属性
                    Dim 成员信息1_ As PropertyInfo() = 类对象_.GetProperties(组合_)
                    For Each 信息1_ As PropertyInfo In 成员信息1_
                        If 信息1_.Name.ToString = 字段或属性名称.ToString Then Return 信息1_.GetValue(Obj, Nothing)
                    Next
            End Select

            Return Nothing
        Catch ex As Exception
            ' Because a missing member, a null Obj and any thrown exception all yield Nothing,
            ' callers cannot tell them apart from a member whose value is Nothing.
            Return Nothing
        End Try


    End Function

#End Region
End Module
End Namespace
