' Fills the control's variables from outside data. One method copies cell values from a DataTable,
' matching a name column to each variable. Two methods cut each variable's value out of a template
' string, taking the text between marker strings built from that variable's name. All three wrap
' their updates in SuspendLayout and ResumeLayout, and catch exceptions so that assignments
' already made stay in place.
Namespace ZENRILIN
Partial Friend Class CALNONOR
    Inherits UserControl

#Region "     方法组×当前控件拆分的部分类文件"
    ''' <summary>
    ''' Both column indexes default to 0, so with no arguments one cell supplies both the lookup
    ''' name and the value.
    ''' </summary>
    Public Sub RenderTable(table As DataTable, Optional valueColumn As Integer = 0, Optional nameColumn As Integer = 0)
        If table IsNot Nothing Then
            If table.Rows.Count <> 0 Then
                If table.Columns.Count = 0 Then
                    Exit Sub
                End If
                Me.SuspendLayout()
                Try
                    Dim lastRow As Integer = table.Rows.Count - 1
                    For r As Integer = 0 To lastRow
                        '取出每一行
                        Try
                            If table.Rows(r) IsNot Nothing Then
                                Dim name As String = table.Rows(r)(nameColumn).ToString
                                ' A row whose name matches no variable is skipped. Because each
                                ' row has its own Try, a failing row does not stop the rows after
                                ' it.
                                If Me.FindVariable(name) IsNot Nothing Then
                                    Dim value As Object = table.Rows(r)(valueColumn)
                                    If value IsNot Nothing Then
                                        Me.FindVariable(name).值 = value.ToString
                                    End If
                                End If
                            Else
                                Exit For
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    ' Runs the link-click handling once with the point (-1, -1), after every row
                    ' has been processed.
                    HandleLinkClick(New Point(-1, -1))
                Catch ex As Exception
                End Try
                ' Sits outside the Try, so layout resumes whether or not the loop threw.
                Me.ResumeLayout()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does work only when the template contains the marker. Each variable's start and end markers
    ''' are suffixed with its name. A variable with no extracted text (Nothing) keeps its previous
    ''' value.
    ''' </summary>
    Public Sub BuildLabelText(template As String, Optional stripFirst As Boolean = True, Optional stripSecond As Boolean = True, Optional trimText As Boolean = True)
        If template Is Nothing Then
            Exit Sub
        End If
        If template.Trim.Length = 0 Then
            Exit Sub
        End If
        If template.Contains("[str12374]") Then
            Me.SuspendLayout()
            Try
                For Each item As 变量 In Me.变量集
                    Dim ss As String
                    ss = ㄖ神__硬件.正则表达式.提取中间文本(template, "[str6740]" & item.NameValue, "[str12380]" & item.NameValue, "", False)
                    If ss IsNot Nothing Then
                        If stripFirst Then
                            ' Each flag removes one pair of marker strings. Removal happens before
                            ' the optional Trim, so whitespace around removed markers is trimmed
                            ' too.
                            ss = ss.Replace("[str3670]", "").Replace("[str6086]", "")
                        End If
                        If stripSecond Then
                            ss = ss.Replace("[str2534]", "").Replace("[str522]", "")
                        End If
                        If trimText Then
                            ss = ss.Trim
                        End If
                        item.值 = ss
                    End If
                Next
            Catch ex As Exception
            End Try
            Me.ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' Unlike BuildLabelText, only the start marker carries the variable's name, while the end
    ''' marker is the same for every variable.
    ''' </summary>
    Public Sub ProcessTemplate(template As String, Optional stripMarks As Boolean = True, Optional trimText As Boolean = True)
        If template Is Nothing Then
            Exit Sub
        End If
        If template.Trim.Length = 0 Then
            Exit Sub
        End If
        If Not template.Contains("[str1034]") Then
            Exit Sub
        End If
        Me.SuspendLayout()
        Try
            Dim normalized As String = template
            Do While normalized.Contains("[str12396]")
                normalized = normalized.Replace("[str12396]", "[str1034]")
            Loop
            For Each item As 变量 In Me.变量集
                Dim ss As String
                ' trimText is applied below, after markers are removed.
                ss = ㄖ神__硬件.正则表达式.提取中间文本(template, "[str6728]" & item.NameValue, "[str1034]")
                If ss IsNot Nothing Then
                    If stripMarks Then
                        ss = ss.Replace("[str3670]", "").Replace("[str6086]", "")
                    End If
                    If trimText Then
                        ss = ss.Trim
                    End If
                    item.值 = ss
                End If
            Next
        Catch ex As Exception
        End Try
        ' Reached even after a caught exception, so the earlier SuspendLayout is always balanced.
        Me.ResumeLayout()
    End Sub
#End Region
End Class
End Namespace
