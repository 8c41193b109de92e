' BuildMethodDoc turns the reflected method in TargetMethod into three text blocks: HeaderBlock,
' BodyBlock and ParameterBlock. Each block is collected as a list of fragments and joined with no
' separator at the end. Along the way it also sets Path from the return type and Cache from
' parameters carrying a described API参数 attribute. TargetMethod must be set before the call. On an
' early exit, earlier values of every block remain.
Imports System.Reflection

Namespace ZENRILIN
    Partial Public Class CalteVia
        Partial Friend Class APIMehods
            ''' <summary>
            ''' Late-bound Object: it must expose ReturnType, ReturnParameter, Name and
            ''' GetParameters, as a MethodInfo does.
            ''' </summary>
            Friend TargetMethod As Object
            Friend ParameterBlock As Object
            Friend HeaderBlock As Object
            ''' <summary>
            ''' The three blocks are written together, only when BuildMethodDoc reaches its last
            ''' lines.
            ''' </summary>
            Friend BodyBlock As Object

            Friend Sub BuildMethodDoc()
                If TargetMethod Is Nothing Then Exit Sub
                Dim headerLines As New List(Of String)
                Dim bodyLines As New List(Of String)
                Dim refNames As New List(Of String)
                headerLines.Add(IntConstOps.DecodeString(2534, IntConstOps.Table))

                ' Return type text goes through two fixed replacements. If it ends with the
                ' checked suffix, the method exits before any block, Path or Cache is assigned.
                Dim returnTypeName As String = TargetMethod.ReturnType.ToString().Replace(IntConstOps.DecodeString(510, IntConstOps.Table), IntConstOps.DecodeString(516, IntConstOps.Table)).Replace(IntConstOps.DecodeString(8474, IntConstOps.Table), IntConstOps.DecodeString(26434, IntConstOps.Table))
                If returnTypeName.EndsWith(IntConstOps.DecodeString(9130, IntConstOps.Table)) Then Exit Sub

                Dim returnTypeText As String = ""
                ' returnTypeText keeps the full normalized name for the body template.
                returnTypeText = TargetMethod.ReturnParameter.ParameterType.ToString().Replace(IntConstOps.DecodeString(510, IntConstOps.Table), IntConstOps.DecodeString(516, IntConstOps.Table)).Replace(IntConstOps.DecodeString(8474, IntConstOps.Table), IntConstOps.DecodeString(26434, IntConstOps.Table))
                Dim shortTypeName As String = TargetMethod.ReturnParameter.ParameterType.ToString().Replace(IntConstOps.DecodeString(510, IntConstOps.Table), IntConstOps.DecodeString(516, IntConstOps.Table)).Replace(IntConstOps.DecodeString(8474, IntConstOps.Table), IntConstOps.DecodeString(26434, IntConstOps.Table))
                If shortTypeName.Contains(IntConstOps.DecodeString(516, IntConstOps.Table)) Then
                    ' Keeps what follows the first match; the +1 skips one character, so a match
                    ' at index 6 leaves the text from index 7 on.
                    shortTypeName = shortTypeName.Substring(shortTypeName.IndexOf(IntConstOps.DecodeString(516, IntConstOps.Table)) + 1)
                End If
                Path = shortTypeName
                ' Path must hold a String here, and ContentType must be a CalteVia.返回内容类型, or the
                ' casts throw.
                If DirectCast(Path, String) = IntConstOps.DecodeString(26442, IntConstOps.Table) Then
                    Path = String.Format(IntConstOps.DecodeString(26454, IntConstOps.Table), CType(ContentType, CalteVia.返回内容类型).ContentKind.ToString())
                End If

                bodyLines.Add(String.Format(IntConstOps.DecodeString(26582, IntConstOps.Table), TargetMethod.Name))
                headerLines.Add(TargetMethod.Name)
                headerLines.Add(IntConstOps.DecodeString(16686, IntConstOps.Table))

                Dim paramInfos As ParameterInfo() = TargetMethod.GetParameters()
                If paramInfos IsNot Nothing AndAlso paramInfos.Length <> 0 Then
                    Dim apiParams As New List(Of CalteVia.API参数)
                    For t As Integer = 0 To paramInfos.Length - 1
                        Dim info As ParameterInfo = paramInfos(t)
                        ' Inherited attributes are included (True). Only the first API参数 per
                        ' parameter is used, and only if its 说明 is not blank.
                        Dim apiAttributes As CalteVia.API参数() = CType(info.GetCustomAttributes(GetType(CalteVia.API参数), True), CalteVia.API参数())
                        If apiAttributes IsNot Nothing AndAlso apiAttributes.Length <> 0 Then
                            Dim apiParam As CalteVia.API参数 = apiAttributes(0)
                            If apiParam.说明 IsNot Nothing AndAlso Len(apiParam.说明.Trim()) <> 0 Then
                                ' Writes the parameter name onto the attribute object itself
                                ' before it is stored.
                                apiParam.ParamName = info.Name
                                apiParams.Add(apiParam)
                            End If
                        End If
                    Next
                    ' With no qualifying parameter, Cache is left as it was rather than emptied.
                    If apiParams.Count <> 0 Then
                        Cache = apiParams.ToArray()
                    End If
                End If

                Dim paramLines As New List(Of String)
                ' Second pass over the parameters, building the header, body and description lines
                ' in parameter order.
                Dim parameters As ParameterInfo() = TargetMethod.GetParameters()
                Dim argNames As New List(Of String)
                Dim hasSpecialParam As Boolean = False
                For index As Integer = 0 To parameters.Length - 1
                    Dim param As ParameterInfo = parameters(index)
                    ' ParameterType.Name has no namespace, so any type with that simple name sets
                    ' the flag.
                    If param.ParameterType.Name = IntConstOps.DecodeString(2780, IntConstOps.Table) Then
                        hasSpecialParam = True
                    End If
                    refNames.Add(param.Name)
                    ' The separator goes after every parameter but the last; with three
                    ' parameters, indices 0 and 1 get it and index 2 gets "".
                    headerLines.Add(String.Format(IntConstOps.DecodeString(2362, IntConstOps.Table), param.Name, If(index <> parameters.Length - 1, IntConstOps.DecodeString(2764, IntConstOps.Table), "")))
                    bodyLines.Add(String.Format(IntConstOps.DecodeString(26642, IntConstOps.Table), param.Name, param.ParameterType.ToString().Replace(IntConstOps.DecodeString(510, IntConstOps.Table), IntConstOps.DecodeString(516, IntConstOps.Table)).Replace(IntConstOps.DecodeString(8474, IntConstOps.Table), IntConstOps.DecodeString(26434, IntConstOps.Table)), If(index <> parameters.Length - 1, IntConstOps.DecodeString(2764, IntConstOps.Table), "")))
                    argNames.Add(param.Name)
                    ' The description comes from ParameterDescriptionReader, given this instance,
                    ' the parameter and its Description.
                    Dim description As String = ParameterDescriptionReader.Invoke(Me, param, ParameterDescriptionReader.Description)
                    ' The description part is appended only when it is non-blank; name and type
                    ' are always written.
                    paramLines.Add(IntConstOps.DecodeString(26674, IntConstOps.Table) & param.Name & IntConstOps.DecodeString(2534, IntConstOps.Table) & IntConstOps.DecodeString(26682, IntConstOps.Table) & param.ParameterType.Name & IntConstOps.DecodeString(2534, IntConstOps.Table) & If(description IsNot Nothing AndAlso Len(description.Trim()) <> 0, IntConstOps.DecodeString(26692, IntConstOps.Table) & description, ""))
                    ' A parameter without a default reports DBNull.Value, whose text is empty, so
                    ' only real defaults add a line.
                    If param.DefaultValue IsNot Nothing AndAlso Len(param.DefaultValue?.ToString()) <> 0 Then
                        paramLines.Add(String.Format(IntConstOps.DecodeString(26702, IntConstOps.Table), IntConstOps.DecodeString(2534, IntConstOps.Table), param.DefaultValue?.ToString()))
                    End If
                    ' Each parameter entry ends with two copies of the same fragment.
                    paramLines.Add(IntConstOps.DecodeString(2534, IntConstOps.Table))
                    paramLines.Add(IntConstOps.DecodeString(2534, IntConstOps.Table))
                Next

                headerLines.Add(IntConstOps.DecodeString(17570, IntConstOps.Table))
                headerLines.Add(IntConstOps.DecodeString(2534, IntConstOps.Table))
                ' The body uses returnTypeName, taken from ReturnType, while the call templates
                ' below use returnTypeText from ReturnParameter.
                bodyLines.Add(String.Format(IntConstOps.DecodeString(26724, IntConstOps.Table), returnTypeName))

                ' Four call templates are chosen by two facts: whether there are parameters, and
                ' whether the special parameter type was seen.
                If argNames.Count <> 0 Then
                    Dim argList As String = Join(argNames.ToArray(), IntConstOps.DecodeString(2764, IntConstOps.Table))
                    argList = IntConstOps.DecodeString(6978, IntConstOps.Table) & argList & IntConstOps.DecodeString(6992, IntConstOps.Table)
                    ' refNames and argNames hold the same names in the same order; only their
                    ' separators and wrapping differ. For parameters a and b, each list holds a
                    ' then b.
                    Dim refList As String = Join(refNames.ToArray(), IntConstOps.DecodeString(27078, IntConstOps.Table))
                    refList = IntConstOps.DecodeString(27088, IntConstOps.Table) & refList & IntConstOps.DecodeString(8292, IntConstOps.Table)
                    If hasSpecialParam Then
                        ' Argument order matters to the template: fragment, return type text,
                        ' DefaultValue, reference list, argument list, fragment.
                        bodyLines.Add(String.Format(IntConstOps.DecodeString(27294, IntConstOps.Table), IntConstOps.DecodeString(572, IntConstOps.Table), returnTypeText, DefaultValue, refList, argList, IntConstOps.DecodeString(572, IntConstOps.Table)))
                    Else
                        bodyLines.Add(String.Format(IntConstOps.DecodeString(27096, IntConstOps.Table), IntConstOps.DecodeString(572, IntConstOps.Table), returnTypeText, DefaultValue, refList, argList, IntConstOps.DecodeString(572, IntConstOps.Table)))
                    End If
                Else
                    If hasSpecialParam Then
                        ' Without parameters the templates take only fragment, return type text,
                        ' DefaultValue and fragment.
                        bodyLines.Add(String.Format(IntConstOps.DecodeString(26910, IntConstOps.Table), IntConstOps.DecodeString(572, IntConstOps.Table), returnTypeText, DefaultValue, IntConstOps.DecodeString(572, IntConstOps.Table)))
                    Else
                        bodyLines.Add(String.Format(IntConstOps.DecodeString(26744, IntConstOps.Table), IntConstOps.DecodeString(572, IntConstOps.Table), returnTypeText, DefaultValue, IntConstOps.DecodeString(572, IntConstOps.Table)))
                    End If
                End If

                ' Closing fragment of the body, appended after the call line.
                bodyLines.Add(String.Format(IntConstOps.DecodeString(27494, IntConstOps.Table), IntConstOps.DecodeString(572, IntConstOps.Table)))
                HeaderBlock = Join(headerLines.ToArray(), "")
                ' The joined body fills the first slot of the same two-slot template used for each
                ' parameter header line.
                BodyBlock = String.Format(IntConstOps.DecodeString(2362, IntConstOps.Table), Join(bodyLines.ToArray(), ""), IntConstOps.DecodeString(572, IntConstOps.Table))
                ParameterBlock = Join(paramLines.ToArray(), "")
            End Sub
        End Class
    End Class
End Namespace
