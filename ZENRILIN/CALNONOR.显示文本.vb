' Builds the string the control displays from the raw text held in _editTarget by replacing
' markers in it. Fragments matching a pattern are first turned into a scaled width based on Width.
' Next, each item of 变量集 is paired with its first matching entry in Bindings, and its two
' placeholder forms are replaced according to that binding's flags. Four fixed markers are then
' swapped for strings ending in ChrW(0) or ChrW(1). When _autoWrap is set, doubled tokens are
' collapsed, and a fixed prefix is added to the result.
Namespace ZENRILIN
Partial Friend Class CALNONOR
    Inherits UserControl

    Private Function BuildDisplayText() As String
        Try
            ' At design time no substitution runs, so the designer shows the raw text.
            If Me.DesignMode Then Return DirectCast(_editTarget, String)
            ' With no bindings and no variables there is nothing to substitute, and the raw text
            ' is returned without the prefix added at the end.
            If Me.Bindings.Count = 0 AndAlso Me.变量集.Count = 0 Then Return DirectCast(_editTarget, String)

            Dim 文本 As String = DirectCast(_editTarget, String)
            ' The call can return Nothing or an empty array, and the next check allows for both.
            Dim 列表 As String() = MarkedPieceFinder.Invoke(文本, IntConstOps.DecodeString(12168, IntConstOps.Table), IntConstOps.DecodeString(12190, IntConstOps.Table), IntConstOps.DecodeString(1684, IntConstOps.Table), False, MarkedPieceFinder.Between)

            If 列表 IsNot Nothing AndAlso 列表.Length <> 0 Then
                For Each p As String In 列表
                    If p Like IntConstOps.DecodeString(12196, IntConstOps.Table) Then
                        ' If the separator is missing, IndexOf gives -1 and Substring throws. The
                        ' outer Catch then shows the message and returns the raw text.
                        Dim ss As String = p.Replace(IntConstOps.DecodeString(1684, IntConstOps.Table), "").Substring(0, p.IndexOf(IntConstOps.DecodeString(378, IntConstOps.Table)))
                        Dim n3 As String = p.Replace(IntConstOps.DecodeString(1684, IntConstOps.Table), "").Substring(p.IndexOf(IntConstOps.DecodeString(378, IntConstOps.Table)) + 1)
                        ' Both parts must be numeric, or the fragment stays unchanged. The width
                        ' is scaled as Width * ss / n3: a width of 200 with 1 and 4 gives 50. A
                        ' zero n3 yields an infinite or NaN double, not an exception.
                        If IsNumeric(ss) AndAlso IsNumeric(n3) Then
                            文本 = Replace(文本, IntConstOps.DecodeString(12206, IntConstOps.Table) & p, IntConstOps.DecodeString(12236, IntConstOps.Table) & CStr(Me.Width * (CDbl(ss) / CDbl(n3))), 1, -1, CompareMethod.Text)
                        End If
                    End If
                Next
            End If

            ' A failure inside this loop, such as CDbl on a non-numeric 值, ends the loop for every
            ' remaining variable. The text keeps the replacements made so far and processing
            ' continues below.
            Try
                Dim scope As BindingScope = Nothing
                For Each 项 As Object In Me.变量集
                    ' Each scope wraps the previous one. Its Variable is what Matches tests
                    ' against each binding, and FirstOrDefault yields Nothing when no binding
                    ' matches.
                    scope = New BindingScope(scope)
                    scope.Variable = CType(项, 变量)
                    Dim 绑定值 As 变量绑定类.Value = Me.Bindings.FirstOrDefault(New Func(Of 变量绑定类.Value, Boolean)(AddressOf scope.Matches))
                    ' A non-null current value from the binding overrides the variable's UserData
                    ' before the checks below.
                    If 绑定值 IsNot Nothing AndAlso 绑定值._currentValue IsNot Nothing Then
                        scope.Variable.UserData = 绑定值._currentValue
                    End If

                    ' The branches are tried in order: empty data, then _hasError, _isReadOnly and
                    ' _isDirty. Only the first true one applies. Every Replace is case-insensitive
                    ' and covers all occurrences, so a name that is the start of a longer name
                    ' also hits that longer placeholder.
                    If scope.Variable.UserData Is Nothing OrElse Len(scope.Variable.UserData) = 0 Then
                        文本 = Replace(文本, IntConstOps.DecodeString(12266, IntConstOps.Table) & scope.Variable.名称, Me.GetLinkText(), 1, -1, CompareMethod.Text)
                        文本 = Replace(文本, IntConstOps.DecodeString(12086, IntConstOps.Table) & scope.Variable.名称, Me.GetLinkText(), 1, -1, CompareMethod.Text)
                    ElseIf 绑定值 IsNot Nothing AndAlso 绑定值._hasError Then
                        ' r falls back to 值 if the format lookup or the date conversion fails,
                        ' because the empty Catch swallows the error.
                        Dim r As String = scope.Variable.值
                        Try
                            ' The property is read late-bound by name from the binding's Member,
                            ' so a missing property only throws into the empty Catch.
                            Dim s As 日期格式() = CType(CallByName(绑定值.Member, IntConstOps.DecodeString(12284, IntConstOps.Table), CallType.Get, GetType(日期格式), False), 日期格式())
                            If s IsNot Nothing AndAlso s.Length <> 0 Then
                                ' Only the first format in the array is used.
                                r = CDate(绑定值._currentValue).ToString(DirectCast(s(0).FormatText, String))
                            End If
                        Catch ex As Exception
                        End Try
                        文本 = Replace(文本, IntConstOps.DecodeString(12266, IntConstOps.Table) & scope.Variable.名称, r, 1, -1, CompareMethod.Text)
                        文本 = Replace(文本, IntConstOps.DecodeString(12086, IntConstOps.Table) & scope.Variable.名称, r, 1, -1, CompareMethod.Text)
                    ElseIf 绑定值 IsNot Nothing AndAlso 绑定值._isReadOnly Then
                        文本 = Replace(文本, IntConstOps.DecodeString(12266, IntConstOps.Table) & scope.Variable.名称, Trim(scope.Variable.值), 1, -1, CompareMethod.Text)
                        文本 = Replace(文本, IntConstOps.DecodeString(12086, IntConstOps.Table) & scope.Variable.名称, Trim(scope.Variable.值), 1, -1, CompareMethod.Text)
                    ElseIf 绑定值 IsNot Nothing AndAlso 绑定值._isDirty Then
                        文本 = Replace(文本, IntConstOps.DecodeString(12266, IntConstOps.Table) & scope.Variable.名称, CStr(Math.Round(CDbl(scope.Variable.值), _decimalPlaces)), 1, -1, CompareMethod.Text)
                        文本 = Replace(文本, IntConstOps.DecodeString(12086, IntConstOps.Table) & scope.Variable.名称, CStr(Math.Round(CDbl(scope.Variable.值), _decimalPlaces)), 1, -1, CompareMethod.Text)
                    Else
                        文本 = Replace(文本, IntConstOps.DecodeString(12266, IntConstOps.Table) & scope.Variable.名称, scope.Variable.值, 1, -1, CompareMethod.Text)
                        文本 = Replace(文本, IntConstOps.DecodeString(12086, IntConstOps.Table) & scope.Variable.名称, scope.Variable.值, 1, -1, CompareMethod.Text)
                    End If
                Next
            Catch ex As Exception
            End Try

            文本 = Replace(文本, IntConstOps.DecodeString(12054, IntConstOps.Table), IntConstOps.DecodeString(12326, IntConstOps.Table) & ChrW(0), 1, -1, CompareMethod.Text)
            文本 = Replace(文本, IntConstOps.DecodeString(12062, IntConstOps.Table), IntConstOps.DecodeString(12338, IntConstOps.Table) & ChrW(1), 1, -1, CompareMethod.Text)
            文本 = Replace(文本, IntConstOps.DecodeString(12070, IntConstOps.Table), IntConstOps.DecodeString(12350, IntConstOps.Table) & ChrW(0), 1, -1, CompareMethod.Text)
            文本 = Replace(文本, IntConstOps.DecodeString(12078, IntConstOps.Table), IntConstOps.DecodeString(12362, IntConstOps.Table) & ChrW(1), 1, -1, CompareMethod.Text)

            ' Each loop repeats until no pair remains, because a single Replace pass can create a
            ' new adjacent pair. For example, three tokens in a row become two and then one.
            If _autoWrap Then
                Do While 文本.Contains(String.Format(IntConstOps.DecodeString(2362, IntConstOps.Table), IntConstOps.DecodeString(2534, IntConstOps.Table), IntConstOps.DecodeString(2534, IntConstOps.Table)))
                    文本 = 文本.Replace(String.Format(IntConstOps.DecodeString(2362, IntConstOps.Table), IntConstOps.DecodeString(2534, IntConstOps.Table), IntConstOps.DecodeString(2534, IntConstOps.Table)), IntConstOps.DecodeString(2534, IntConstOps.Table))
                Loop
                ' Pairs of a second token are replaced by the token used in the first loop, not by
                ' one of their own.
                Do While 文本.Contains(String.Format(IntConstOps.DecodeString(2362, IntConstOps.Table), IntConstOps.DecodeString(572, IntConstOps.Table), IntConstOps.DecodeString(572, IntConstOps.Table)))
                    文本 = 文本.Replace(String.Format(IntConstOps.DecodeString(2362, IntConstOps.Table), IntConstOps.DecodeString(572, IntConstOps.Table), IntConstOps.DecodeString(572, IntConstOps.Table)), IntConstOps.DecodeString(2534, IntConstOps.Table))
                Loop
                Do While 文本.Contains(String.Format(IntConstOps.DecodeString(2362, IntConstOps.Table), IntConstOps.DecodeString(522, IntConstOps.Table), IntConstOps.DecodeString(522, IntConstOps.Table)))
                    文本 = 文本.Replace(String.Format(IntConstOps.DecodeString(2362, IntConstOps.Table), IntConstOps.DecodeString(522, IntConstOps.Table), IntConstOps.DecodeString(522, IntConstOps.Table)), IntConstOps.DecodeString(2534, IntConstOps.Table))
                Loop
            End If

            ' The prefix is added only on this path. The early returns and the error path give the
            ' text without it.
            Return IntConstOps.DecodeString(12156, IntConstOps.Table) & 文本
        Catch ex As Exception
            ' Any error outside the inner Try lands here. The user sees the message, and the
            ' control falls back to the unprocessed text.
            MsgBox(ex.Message)
            Return DirectCast(_editTarget, String)
        End Try
    End Function

End Class
End Namespace
