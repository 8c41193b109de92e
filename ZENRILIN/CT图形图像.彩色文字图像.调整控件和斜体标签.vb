' Recognises and parses adjustment-control markup and italic tags for the colored text image. A
' control tag is the marker followed by comma-separated fields: prefix, suffix, unit, minimum,
' maximum and value. One function validates such a tag, one builds a new 数值调整 from it, and one
' finds an existing entry in ChValueList by its suffix. The italic helpers match the opening and
' closing tags as whole strings. Every function here returns False or Nothing instead of throwing.
Imports System.Windows.Forms

Namespace ZENRILIN
    Partial Class CT图形图像
        Partial Public Class 彩色文字图像
            '内部调用

#Region "本地算法"
            Private Function _Is调整控件(ByVal S As String) As Boolean
                Try
                    Dim SS As String = S.ToString.Replace(vbCrLf, "").Trim
                    If Not SS.ToString.Trim.StartsWith("<!调整控件!>") Then Return False
                    ' The marker is attached to the first field, so splitting the whole string
                    ' already gives the field count.
                    If SS.Split(","c).Length < 6 Then Return False
                    ' The marker is 8 characters long, so Substring(8) leaves only the fields; for
                    ' example "<!调整控件!>W,w,px,0,100,50" yields W, w, px, then 0, 100 and 50, which
                    ' must be numeric.
                    Dim SSS() As String = SS.Substring(8).Split(","c)
                    If SSS(0).Trim.Length = 0 Then Return False
                    If SSS(1).Trim.Length = 0 Then Return False
                    If SSS(2).Trim.Length = 0 Then Return False
                    If Not IsNumeric(SSS(3).Trim) Then Return False
                    If Not IsNumeric(SSS(4).Trim) Then Return False
                    If Not IsNumeric(SSS(5).Trim) Then Return False
                    Return True
                Catch
                    Return False
                End Try
            End Function

            Private Function _Get调整控件(ByVal S As String) As 数值调整
                Try
                    Dim Cf As New 数值调整()
                    ' Conversion errors are swallowed here, so a bad number still returns the
                    ' object with only the fields set before it.
                    Try
                        Dim ss As String = S.Trim.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "").Replace(vbCrLf, "")
                        If Not ss.ToString.StartsWith("<!调整控件!>") Then Return Nothing
                        If ss.Split(","c).Length < 6 Then Return Nothing
                        ss = ss.Substring(8)
                        With Cf
                            Dim ss数组() As String = ss.Split(","c)
                            .Prefix = ss数组(0).Trim
                            .Suffix = ss数组(1).Trim
                            .Unit = ss数组(2).Trim
                            .Minimum = CDbl(ss数组(3).Trim)
                            .Maximum = CDbl(ss数组(4).Trim)
                            .Value = CDbl(ss数组(5).Trim)
                            .Label = GetLinktip(ss数组)
                        End With
                    Catch
                    End Try
                    Return Cf
                Catch
                    Return Nothing
                End Try
            End Function

            Private Function _Find调整控件(ByVal S As String) As 数值调整
                Try
                    ' Without a live host no lookup is attempted.
                    If 宿主 Is Nothing Then Return Nothing
                    If 宿主.IsDisposed Then Return Nothing

                    Dim ss As String = S.Trim.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "").Replace(vbCrLf, "")
                    If Not ss.ToString.StartsWith("<!调整控件!>") Then Return Nothing
                    ' Only four fields are required because just the suffix in field 1 is
                    ' compared.
                    If ss.Split(","c).Length < 4 Then Return Nothing
                    ss = ss.Substring(8).ToString
                    Dim ss数组() As String = ss.Split(","c)
                    ' The first entry whose suffix equals the trimmed field 1 is returned; entries
                    ' without a suffix are skipped.
                    For Each Item As 数值调整 In ChValueList
                        If Item.Suffix IsNot Nothing Then
                            If Item.Suffix.ToString = ss数组(1).Trim Then
                                Return Item
                            End If
                        End If
                    Next
                    Return Nothing
                Catch
                    Return Nothing
                End Try
            End Function

            Private Function _IsItalic(ByVal S As String) As Boolean
                Try
                    ' Surrounding whitespace is ignored, but the tag text must otherwise match
                    ' exactly.
                    Return (S.ToString.Trim = "<Italic>")
                Catch
                    Return False
                End Try
            End Function

            Private Function _IsItalicEnd(ByVal S As String) As Boolean
                Try
                    Return (S.ToString.Trim = "</Italic>")
                Catch
                    Return False
                End Try
            End Function
#End Region
        End Class
    End Class
End Namespace
