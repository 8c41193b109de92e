' Fills the control's variables from marker-delimited text, prepares the control when it loads,
' and compares two values. RenderLinks normalizes the closing marker. For each entry in 变量集 it
' then extracts the text between "[引入DS值->" plus the entry's NameValue and "<-DS值]", and stores
' the cleaned result in that entry's 值. DeepEquals compares values by type name, then by ToString,
' or element by element for arrays.
Namespace ZENRILIN
    Partial Friend Class CALNONOR
        Inherits UserControl

        Public Sub RenderLinks(ByVal 内容 As String, Optional ByVal 清理 As Boolean = True,
                     Optional ByVal 修剪空白 As Boolean = True)
            ' Null or whitespace-only input, or input without a closing marker, leaves every
            ' variable unchanged.
            If 内容 Is Nothing Then Exit Sub
            If 内容.Trim().Length = 0 Then Exit Sub
            If Not 内容.Contains("<-DS值]") Then Exit Sub
            Me.SuspendLayout()
            Try
                Dim 文本 As String = 内容
                ' Looping catches nested brackets: "[[<-DS值]" becomes "[<-DS值]" after one pass,
                ' then "<-DS值]".
                Do While 文本.Contains("[<-DS值]")
                    文本 = 文本.Replace("[<-DS值]", "<-DS值]")
                Loop
                Do While 文本.Contains("")
                    文本 = 文本.Replace("<-DS值]", "<-DS值]")
                Loop
                Dim 值 As String
                For Each 项 As 变量 In Me.变量集
                    值 = ㄖ神__硬件.正则表达式.提取中间文本(内容, "[引入DS值->" & 项.NameValue, "<-DS值]")
                    ' If extraction returns Nothing, the variable keeps its previous value.
                    If 值 IsNot Nothing Then
                        If 清理 Then
                            值 = 值.Replace("", "").Replace("", "").Replace("", "").Replace("", "")
                        End If
                        If 修剪空白 Then
                            值 = 值.Trim()
                        End If
                        ' The length check keeps Substring from running on an empty string.
                        If 值.Length <> 0 Then
                            If 值.EndsWith("") Then
                                值 = 值.Substring(0, 值.Length - 1)
                            End If
                        End If
                        项.值 = 值
                    End If
                Next
            Catch ex As Exception
            End Try
            ' This sits after the Try because exceptions are swallowed, so layout always resumes.
            Me.ResumeLayout()
        End Sub

        Public Shadows Sub Refresh()
            MyBase.Refresh()
        End Sub

        ''' <summary>
        ''' The parent form is recorded as DSL.宿主 even in design mode.
        ''' </summary>
        Private Sub HandleLoad2(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            If Me.ParentForm IsNot Nothing Then
                DSL.宿主 = Me.ParentForm
            End If
            If Me.DesignMode Then Exit Sub
            If _updateMode = 更新方式.自动 Then
                Me.Invalidate()
            End If
            Me.PerformLayout()
            MyBase.Refresh()
        End Sub

        ''' <summary>
        ''' Example: {1,2} and {1,3} have the same type and length but differ at index 1, giving
        ''' False. Any exception also returns False.
        ''' </summary>
        Friend Shared Function DeepEquals(ByVal 值1 As Object, ByVal 值2 As Object) As Boolean
            Try
                If 值1 Is Nothing AndAlso 值2 Is Nothing Then Return True
                If 值1 Is Nothing OrElse 值2 Is Nothing Then Return False
                Dim 类型1 As Type = 值1.GetType()
                Dim 类型2 As Type = 值2.GetType()
                If 类型1.FullName <> 类型2.FullName Then Return False
                If Not 类型1.IsArray Then Return 值1.ToString() = 值2.ToString()
                Dim 数组1 As Array = CType(值1, Array)
                Dim 数组2 As Array = CType(值2, Array)
                If 数组1.Length <> 数组2.Length Then Return False
                Dim 上限 As Integer = 数组1.Length - 1
                For 索引 As Integer = 0 To 上限
                    If 数组1(索引) <> 数组2(索引) Then Return False
                Next
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class
End Namespace
