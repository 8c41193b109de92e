' Module-level helpers: two functions compare two values by the Location of the first element 提取
' returns for each, and two split a method's parameters into those typed CalteVia.WebAPI客户端 and
' the rest.
Imports System.Drawing.Imaging
Imports System.Management
Imports System.Reflection
Imports System.Windows.Forms.ListBox
Namespace ZENRILIN
Module Module1
    ''' <summary>
    ''' Both arguments Nothing gives False and exactly one Nothing gives True; only when both are
    ''' set do the Locations decide.
    ''' </summary>
    Friend Function AreItemBoundsEqual(ARR1, Arr2) As Boolean
        If ARR1 Is Nothing AndAlso Arr2 Is Nothing Then
            AreItemBoundsEqual = False
        ElseIf (ARR1 Is Nothing AndAlso Arr2 IsNot Nothing) OrElse (ARR1 IsNot Nothing AndAlso Arr2 Is Nothing) Then
            AreItemBoundsEqual = True
        Else
            AreItemBoundsEqual = (神扩展.神扩展.提取(ARR1)(0).Location = 神扩展.神扩展.提取(Arr2)(0).Location)
        End If
    End Function

    ''' <summary>
    ''' Same Nothing rules and Location comparison as AreItemBoundsEqual.
    ''' </summary>
    Friend Function IsPointWithinBounds(ARR1, Arr2) As Boolean
        If ARR1 Is Nothing AndAlso Arr2 Is Nothing Then
            IsPointWithinBounds = False
        ElseIf (ARR1 Is Nothing AndAlso Arr2 IsNot Nothing) OrElse (ARR1 IsNot Nothing AndAlso Arr2 Is Nothing) Then
            IsPointWithinBounds = True
        Else
            IsPointWithinBounds = (神扩展.神扩展.提取(ARR1)(0).Location = 神扩展.神扩展.提取(Arr2)(0).Location)
        End If
    End Function

    Friend Function GetFilteredParameters(参数 As MethodInfo) As ParameterInfo()
        Return 神扩展.神扩展.数组(神扩展.神扩展.提取(参数.GetParameters(), Function(x) (x.ParameterType Is GetType(CalteVia.WebAPI客户端))))
    End Function

    Friend Function FindParametersByName(参数 As MethodInfo) As ParameterInfo()
        Dim 类名 As String = GetType(CalteVia.WebAPI客户端).Name
        ' Drops a parameter whose type is the client type or merely shares its simple name, so a
        ' same-named type from another namespace is excluded too.
        Return 神扩展.神扩展.数组(神扩展.神扩展.提取(参数.GetParameters(), Function(x) Not (x.ParameterType Is GetType(CalteVia.WebAPI客户端)) AndAlso x.ParameterType.Name <> 类名))
    End Function

End Module
End Namespace
