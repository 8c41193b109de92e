' Sets one named field or property on an object through reflection. It searches public and
' non-public members, both instance and static, and compares names without regard to case. 成员目标
' chooses fields, properties or both; with both, fields are searched first. Enum members get the
' value parsed from its text, and other members get it through Convert.ChangeType. The first match
' is written and True is returned; no match or any exception gives False.
Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
    ''' <summary>
    ''' 给对象的内部成员赋值
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="Obj"></param>
    ''' <param name="字段或属性名称"></param>
    ''' <param name="要设置的值"></param>
    ''' <returns></returns>
    Public Function 给内部成员赋值(Of T As Class)(Obj As T, 字段或属性名称 As String, 要设置的值 As Object, Optional 成员目标 As 成员类型 = 成员类型.所有) As Boolean
        Dim flag As System.Reflection.BindingFlags = System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.[Public] Or System.Reflection.BindingFlags.NonPublic
        Try
            Dim ta As Type = Obj.GetType
            Dim fa As System.Reflection.FieldInfo()
            Dim pa As System.Reflection.PropertyInfo()
            Select Case 成员目标
                Case 成员类型.所有
                    For Each f As System.Reflection.FieldInfo In ta.GetFields(flag)
                        ' Names are compared in lowercase, so "Count" matches a field named
                        ' "count".
                        If f.Name.ToLower = 字段或属性名称.ToLower Then
                            If f.FieldType.IsEnum Then
                                ' Enum.Parse with ignoreCase True accepts a member name in any
                                ' case or a numeric string; a Nothing value fails at ToString and
                                ' ends in False.
                                f.SetValue(Obj, [Enum].Parse(f.FieldType, 要设置的值.ToString, True))
                            Else
                                ' ChangeType turns, for example, the string "42" into Integer 42
                                ' for an Integer field; an unconvertible value throws and is
                                ' caught.
                                f.SetValue(Obj, System.Convert.ChangeType(要设置的值, f.FieldType))
                            End If
                            ' Returning on the first match means that under 所有 a field hides a
                            ' property of the same name.
                            Return True
                        End If
                    Next
                    For Each p As System.Reflection.PropertyInfo In ta.GetProperties(flag)
                        ' This check sits inside the loop, so Warn runs once for each property
                        ' examined while the name starts with "属性.".
                        If 字段或属性名称.StartsWith("属性.") Then Warn(String.Format("外部使用 属性. 前缀定位对象的内部属性是一种不推荐的用法！", p.Name, 字段或属性名称))
                        If p.Name.ToLower = 字段或属性名称.ToLower Then
                            If p.PropertyType.IsEnum Then
                                ' The trailing Nothing is the index argument, so only non-indexed
                                ' properties fit; a property without a setter throws and yields
                                ' False.
                                p.SetValue(Obj, [Enum].Parse(p.PropertyType, 要设置的值.ToString, True), Nothing)
                            Else
                                p.SetValue(Obj, System.Convert.ChangeType(要设置的值, p.PropertyType), Nothing)
                            End If
                            Return True
                        End If
                    Next
                Case 成员类型.字段
                    fa = ta.GetFields(flag)
                    For Each f As System.Reflection.FieldInfo In fa
                        If f.Name.ToLower = 字段或属性名称.ToLower Then
                            If f.FieldType.IsEnum Then
                                f.SetValue(Obj, [Enum].Parse(f.FieldType, 要设置的值.ToString, True))
                            Else
                                f.SetValue(Obj, System.Convert.ChangeType(要设置的值, f.FieldType))
                            End If
                            Return True
                        End If
                    Next
                Case 成员类型.属性
                    pa = ta.GetProperties(flag)
                    For Each p As System.Reflection.PropertyInfo In pa
                        If p.Name.ToLower = 字段或属性名称.ToLower Then
                            If p.PropertyType.IsEnum Then
                                p.SetValue(Obj, [Enum].Parse(p.PropertyType, 要设置的值.ToString, True), Nothing)
                            Else
                                p.SetValue(Obj, System.Convert.ChangeType(要设置的值, p.PropertyType), Nothing)
                            End If
                            Return True
                        End If
                    Next
            End Select
            ' Reached when nothing matched, or when 成员目标 is outside the three handled values.
            Return False
        Catch ex As Exception
            ' Every failure, including a Nothing Obj, is reported only as False and the exception
            ' is discarded.
            Return False
        End Try
    End Function

End Module
End Namespace
