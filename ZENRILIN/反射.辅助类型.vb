' Holds helper types for reflection: a watch matcher that compares a target with the first
' argument, a file name and path pair shown as its path, and a class that resets one field or
' property of CurrentValue. Both reset methods receive a late-bound member object. Each checks the
' skip attribute 清空时忽略 and any DefaultValueAttribute, then uses the member type to choose between
' clearing, zero or Nothing.
Imports System.Reflection
Imports System.ComponentModel

Namespace ZENRILIN
Partial Public Class 反射


    Partial Public Class 对象监视器
        Implements IEnumerable(Of Object)

        Friend NotInheritable Class WatchHandler
            Public Target As Object

            Friend Function IsMatch(x As Object()) As Boolean
                ' Values that are Nothing or IConvertible are compared by value through late-bound
                ' equality, so a target 5 matches an argument 5.0; any other value must be the
                ' same instance.
                If (x(0) Is Nothing OrElse TypeOf x(0) Is IConvertible) AndAlso (Target Is Nothing OrElse TypeOf Target Is IConvertible) Then Return x(0) = Target
                Return x(0) Is Target
            End Function

        End Class

    End Class

    Public NotInheritable Class 文件名和路径
        Public 文件名 As String
        Public 路径 As String

        Public Overrides Function ToString() As String
            ' String conversion and display show only 路径, never 文件名.
            Return Me.路径
        End Function

    End Class

    Friend NotInheritable Class ReflectedProperty
        Public CurrentValue As Object

        ''' <summary>
        ''' Resets one field of CurrentValue, so CurrentValue must be set before this call.
        ''' </summary>
        Friend Sub SetValue(x As Object)
            If x.FieldType.IsArray Then Return

            Dim b As 清空时忽略() = x.GetCustomAttributes(GetType(清空时忽略), True)
            If b IsNot Nothing AndAlso b.Length <> 0 Then Return

            Dim e As DefaultValueAttribute() = x.GetCustomAttributes(GetType(DefaultValueAttribute), True)
            ' Boolean fields are skipped only after the default is applied, as properties
            ' below do.
            If e IsNot Nothing AndAlso e.Length <> 0 Then
                x.SetValue(Me.CurrentValue, e(0).Value)
                Return
            End If

            If x.FieldType Is GetType(Boolean) Then Return

            ' Generic members are emptied in place through their Clear method rather than
            ' replaced; a Nothing value or a type without Clear makes the call fail.
            If x.FieldType.IsGenericType Then
                Dim k As Object = x.GetValue(Me.CurrentValue)
                k.GetType.GetMethod("Clear").Invoke(k, Nothing)
            ElseIf x.FieldType.IsPrimitive Then
                ' ChangeType turns integer 0 into the field's primitive type, e.g. 0.0 for a
                ' Double.
                x.SetValue(Me.CurrentValue, Convert.ChangeType(0, x.FieldType))
            Else
                x.SetValue(Me.CurrentValue, Nothing)
            End If
        End Sub

        Friend Sub GetValue(x As Object)
            ' Properties whose setter is missing or not public are skipped. Arrays and Booleans
            ' are tested only after the default, so a DefaultValueAttribute still applies to them.
            If x.GetSetMethod(False) Is Nothing Then Return

            Dim b As 清空时忽略() = x.GetCustomAttributes(GetType(清空时忽略), True)
            If b IsNot Nothing AndAlso b.Length <> 0 Then Return

            Dim e As DefaultValueAttribute() = x.GetCustomAttributes(GetType(DefaultValueAttribute), True)
            If e IsNot Nothing AndAlso e.Length <> 0 Then
                x.SetValue(Me.CurrentValue, e(0).Value, Nothing)
                Return
            End If

            If x.PropertyType.IsArray Then Return
            If x.PropertyType Is GetType(Boolean) Then Return

            If x.PropertyType.IsGenericType Then
                Dim k As Object = x.GetValue(Me.CurrentValue, Nothing)
                k.GetType.GetMethod("Clear").Invoke(k, Nothing)
            ElseIf x.PropertyType.IsPrimitive Then
                x.SetValue(Me.CurrentValue, Convert.ChangeType(0, x.PropertyType), Nothing)
            Else
                x.SetValue(Me.CurrentValue, Nothing, Nothing)
            End If
        End Sub

    End Class

End Class
End Namespace
