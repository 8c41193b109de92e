' Recognises the kind of a single text line for the coloured text image. Each private predicate
' first normalises the line by trimming, upper-casing and removing spaces. It then tests the
' result against a fixed keyword, either as a prefix or as a whole-line match, or checks it as a
' colour directive. Any exception, such as a Nothing input, makes the predicate return False.
Imports System.Drawing.Imaging
Imports System.Web.Script.Serialization
Imports System.Web

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms


Namespace ZENRILIN
Partial Class CT图形图像


#Region "文本 + 图片数据对象"
    Partial Public Class 彩色文字图像



#Region "字符串解析"

        Private Function _IsLineB(S As String) As Boolean
            Try

                ' This is a prefix test, so text may follow the keyword: "延长线 abc" normalises to
                ' "延长线ABC" and still returns True.
                If S.Trim.ToUpper.Replace(" ", "").Replace(" ", "").StartsWith("延长线") Then
                    Return True
                End If
                Return False

            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Function _IsLineC(S As String) As Boolean
            Try

                If S.Trim.ToUpper.Replace(" ", "").Replace(" ", "").StartsWith("航班结束") Then
                    Return True
                End If
                Return False

            Catch ex As Exception
                Return False
            End Try
        End Function


        Private Function _IsLineD(S As String) As Boolean
            Try

                ' The line is upper-cased before the test, so a lower-case "下冰key" also matches
                ' this prefix.
                If S.Trim.ToUpper.Replace(" ", "").Replace(" ", "").StartsWith("下冰KEY") Then
                    Return True
                End If
                Return False

            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Function _IsCenterStart(S As String) As Boolean

            Try
                ' Unlike the prefix tests, this needs equality, so any extra text after the
                ' keyword gives False.
                If S.Trim.ToUpper.Replace(" ", "").Replace(" ", "") = "中央控制" Then
                    Return True
                End If
                Return False
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Function _IsCenterEnd(S As String) As Boolean

            Try
                Return S.Trim.ToUpper.Replace(" ", "").Replace(" ", "") = "本层控制"

            Catch ex As Exception
                Return False
            End Try

        End Function


#End Region

        Private Function _IsColor(S As String) As Boolean
            Try
                ' Parentheses are removed along with spaces, so "颜色(255, 0, 0);" becomes
                ' "颜色255,0,0;".
                Dim S0 As String = S.Trim.ToUpper.Replace(" ", "").Replace(" ", "").Replace("(", "").Replace(")", "")
                ' The line must have the keyword prefix, a trailing semicolon, and three or four
                ' comma-separated parts.
                If S0.StartsWith("颜色") AndAlso S0.EndsWith(";") AndAlso (S0.Split(","c).Length = 3 OrElse S0.Split(","c).Length = 4) Then

                    ' Starting at index 2 skips the two-character keyword, and the length minus 3
                    ' also drops the final ";", so "颜色255,0,0;" leaves "255,0,0".
                    S0 = S0.Substring(2, S0.Length - 3)

                    Select Case S0.Split(","c).Length
                        Case 3
                            For ix As Integer = 0 To 2
                                ' Every part must pass IsNumeric, so "255,x,0" returns False.
                                If Not IsNumeric(S0.Split(","c)(ix)) Then
                                    Return False
                                End If
                            Next
                            Return True

                        ' A fourth numeric part is accepted as well, for example "1,2,3,4".
                        Case 4
                            For ij As Integer = 0 To 3
                                If Not IsNumeric(S0.Split(","c)(ij)) Then
                                    Return False
                                End If
                            Next
                            Return True

                        Case Else
                            Return False
                    End Select
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Function _IsColorEnd(S As String) As Boolean
            Try
                ' This is a whole-line match, like the control keywords above.
                Return S.Trim.ToUpper.Replace(" ", "").Replace(" ", "") = "本层颜色"
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class
#End Region


End Class
End Namespace
