' Holds a web API handler method and checks its signature before use. Initialize copies Method
' into the entry point 动态入口点 and into TargetMethod, so it must run before Validate, which
' otherwise returns an empty string. Validate reads the handler's return type and parameters, sets
' status 400 on the client's response when it finds errors, and records Summary and IsPublic.
' GetParameterDescription reads parameter descriptions from Cache.
Imports System.Reflection
Imports ZENRILIN
Namespace ZENRILIN
Partial Public Class CalteVia

    Partial Friend Class APIMehods
        ''' <summary>
        ''' Typed as Object, so ReturnType, Name and GetParameters are resolved by late binding at
        ''' run time.
        ''' </summary>
        Friend 动态入口点 As Object
        ''' <summary>
        ''' GetParameterDescription reads this as an API参数 array; Nothing or an empty array means no
        ''' descriptions.
        ''' </summary>
        Friend Cache As Object

        ''' <summary>
        ''' The handler method; kept in 方法, which the two-argument constructor sets.
        ''' </summary>
        Friend Property Method As MethodInfo
            Get
                Return DirectCast(方法, MethodInfo)
            End Get
            Set(value As MethodInfo)
                方法 = value
            End Set
        End Property

        ''' <summary>
        ''' Points the checks (Validate) and the documentation (BuildMethodDoc) at the handler method.
        ''' </summary>
        Friend Sub Initialize()
            动态入口点 = Method
            TargetMethod = Method
        End Sub

        ''' <summary>
        ''' Returns an empty string when there is nothing to report, when b or the entry point is
        ''' Nothing, or when any exception occurs; otherwise it returns the messages joined by
        ''' commas.
        ''' </summary>
        Friend Function Validate(ByVal b As WebAPI客户端) As String

            Dim i As Int32
            Dim parameters As ParameterInfo()
            Dim param As ParameterInfo
            Dim NamedParams As List(Of String)
            Try
                If b Is Nothing Then Return ""
                If Me.动态入口点 Is Nothing Then Return ""
                NamedParams = New List(Of String)
                i = 0
                If Me.动态入口点.ReturnType.FullName.Replace("", "").Contains("") Then
                    b._context.Response.StatusCode = 400
                    NamedParams.Add("" & 错误信息内容(错误代码.CODE_0026, Me.动态入口点.Name))
                End If
                parameters = Me.动态入口点.GetParameters()
                For n As Integer = 0 To parameters.Length - 1
                    param = parameters(n)
                    If param.ParameterType.Name = "" Then
                        ' i counts matching parameters; with matches at positions 0 and 2, i
                        ' reaches 2 at n=2, Summary takes the second name, CODE_0025 is added and
                        ' the loop stops.
                        i += 1
                        Me.Summary = param.Name
                    End If
                    If i > 1 Then
                        b._context.Response.StatusCode = 400
                        NamedParams.Add("" & 错误信息内容(错误代码.CODE_0025, Me.动态入口点.Name))
                        Exit For
                    End If
                Next
                ' Set whenever any parameter matched, even if errors were recorded.
                If i <> 0 Then Me.IsPublic = True
                If NamedParams.Count = 0 Then Return ""
                b._context.Response.StatusCode = 400
                ' Appended after any other error, so the joined text always ends with the
                ' CODE_0027 message.
                NamedParams.Add(错误信息内容(错误代码.CODE_0027, Me.动态入口点.Name))
                Return String.Join(", ", NamedParams.ToArray())
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public ReadOnly Property GetLength As ULong
            Get
                ' CULng raises OverflowException for a negative LastCallTicks.
                Return CULng(Me.LastCallTicks)
            End Get
        End Property

        Private Function GetParameterDescription(ByVal b As ParameterInfo) As String
            Dim Arr As API参数()
            Dim item As API参数
            If Me.Cache Is Nothing Then Return Nothing
            If DirectCast(Me.Cache, Array).Length = 0 Then Return Nothing
            If b Is Nothing Then Return Nothing
            Arr = DirectCast(Me.Cache, API参数())
            For n As Integer = 0 To Arr.Length - 1
                item = Arr(n)
                If item.ParamName = b.Name Then
                    ' Only the first entry whose name matches is used; a blank description gives
                    ' Nothing without checking later entries.
                    If item.说明 IsNot Nothing AndAlso Len(Trim(item.说明)) <> 0 Then Return item.说明
                    Return Nothing
                End If
            Next
            Return Nothing
        End Function
    End Class

End Class
End Namespace
