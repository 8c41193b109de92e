' Recognizes and parses inline text tags for an adjustment control and for italic on/off markers.
' An adjustment tag is a comma list after a "[prefix]" marker. _Is调整控件 checks its shape, _Get调整控件
' builds a 数值调整 from it, and _Find调整控件 finds an existing entry in ChValueList by its first field.
' Each routine catches its own exceptions and reports failure as False or Nothing.
Imports System.Xml.XPath
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.Math
Imports System.Drawing.Text
Imports System.Web
Imports System.Collections.Generic


Namespace ZENRILIN
Partial Public Class 图形图像
    Partial Class 彩色文字图像

        ''' <summary>
        ''' Searched by _Find调整控件; if it is Nothing the loop throws and the lookup returns Nothing.
        ''' </summary>
        Friend ChValueList As List(Of 数值调整)


        Private Function _Is调整控件(ByVal S As String) As Boolean
            Try

                Dim strTag As String = [S].ToLower.Replace("<调整>", "").Trim

                If strTag.ToLower.Trim.StartsWith("[prefix]") Then

                    ' The prefix sticks to the first piece, so this count equals the field count;
                    ' "[prefix]a,b,c,1,2,3" gives six pieces and arrValue "a","b","c","1","2","3".
                    If strTag.Split(",").Length >= 6 Then

                        Dim arrValue() As String = strTag.Substring(8).Split(",")

                        ' The first three fields must be non-blank and fields four to six numeric;
                        ' any extra fields go unchecked.
                        If arrValue(0).Trim.Length = 0 Then Return False
                        If arrValue(1).Trim.Length = 0 Then Return False
                        If arrValue(2).Trim.Length = 0 Then Return False

                        If Not IsNumeric(arrValue(3).Trim) Then Return False
                        If Not IsNumeric(arrValue(4).Trim) Then Return False
                        If Not IsNumeric(arrValue(5).Trim) Then Return False

                        Return True
                    End If
                End If
            Catch
            End Try
            Return False
        End Function
        Private Function _Get调整控件(ByVal S As String) As 数值调整

            Try

                Dim C As New 数值调整

                ' Errors in this inner block are swallowed, so a half-filled C comes back instead
                ' of Nothing.
                Try

                    ' Case is kept here, so fields are stored as written; only the prefix test
                    ' ignores case.
                    Dim strTag As String = [S].Trim.Replace("<调整>", "").Replace("</", "").Replace(">", "").Replace("<调整>", "")

                    If Not strTag.ToLower.StartsWith("[prefix]") Then Return Nothing

                    If strTag.Split(",").Length < 6 Then Return Nothing

                    strTag = strTag.Substring(8)

                    '1,79,64,63,60,22,4
                    Dim arrValue() As String = strTag.Split(",")

                    C.名称 = arrValue(0).Trim
                    C.中文名称 = arrValue(1).Trim
                    C.值 = arrValue(2).Trim

                    C.原点X = GetSingle(arrValue(3).Trim)
                    C.原点Y = GetSingle(arrValue(4).Trim)

                    C.横线X = GetSingle(arrValue(5).Trim)
                    C.竖线Y = _Get竖线Y(arrValue)
                Catch
                End Try

                Return C
            Catch
                Return Nothing
            End Try
        End Function

        Private Function _Find调整控件(ByVal S As String) As 数值调整

            Try

                If 宿主 Is Nothing Then Return Nothing

                If 宿主.IsDisposed Then Return Nothing

                Dim strTag As String = [S].Trim.Replace("<调整>", "").Replace("</", "").Replace(">", "").Replace("<调整>", "")

                If Not strTag.ToLower.StartsWith("[prefix]") Then Return Nothing

                ' Needs only four fields, fewer than parsing demands.
                If strTag.Split(",").Length < 4 Then Return Nothing

                strTag = strTag.Substring(8).ToLower

                Dim arrValue() As String = strTag.Split(",")

                For Each C In ChValueList

                    ' Both sides are lowercased, and the tag's first field is compared with each
                    ' entry's 中文名称; the first match wins.
                    If C.中文名称 IsNot Nothing AndAlso C.中文名称.ToLower = arrValue(0).Trim Then
                        Return C
                    End If
                Next
                Return Nothing

            Catch
                Return Nothing
            End Try
        End Function

        Private Function _IsItalic(ByVal S As String) As Boolean
            Try
                ' Exact match after trimming and lowercasing; a Nothing argument throws and falls
                ' through to False.
                Return [S].ToLower.Trim = "<转斜体>"
            Catch
            End Try
            Return False
        End Function
        Private Function _IsItalicEnd(ByVal S As String) As Boolean
            Try
                Return S.ToLower.Trim = "</转斜体>"
            Catch

            End Try
            Return False
        End Function
    End Class
End Class
End Namespace
