' These helpers classify single markup lines for the coloured text image. The font helpers first
' normalise the line by trimming, lowercasing and removing tabs and line breaks, then test for an
' opening or closing font tag or read the text after "<font". IsCode instead tests the raw string
' against a fixed set of tag prefixes. None of them keeps state; only _GetFont reads FontColor, as
' its fallback.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Namespace ZENRILIN
Partial Public Class 图形图像

    Partial Public Class 彩色文字图像

        ''' <summary>
        ''' 判断是不是个彩色文字开始标志
        ''' </summary>
        ''' <param name="S"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function _IsFont(ByVal S As String) As Boolean
            Try
                ' Tabs and line breaks are removed from inside the tag as well, so "<font\tcolor="
                ' still matches; if S is Nothing the call throws and the Catch reports False.
                Return S.Trim.ToLower.Replace(vbTab, "").Replace(vbTab, "").Replace(vbCr, "").Replace(vbLf, "").StartsWith("<font color=")
            Catch

                Return False
            End Try

        End Function
        ''' <summary>
        ''' 判断是不是个彩色文字结束标志
        ''' </summary>
        ''' <param name="S"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function _IsFontEnd(ByVal S As String) As Boolean
            Try
                ' Unlike _IsFont, this needs the whole normalised string to equal the end tag, so
                ' "</font>x" does not count as an end tag.
                Return S.Trim.ToLower.Replace(vbTab, "").Replace(vbTab, "").Replace(vbCr, "").Replace(vbLf, "") = "</font>"
            Catch
                Return False
            End Try

        End Function
        ''' <summary>
        ''' 获取文字色彩
        ''' </summary>
        ''' <param name="S"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function _GetFont(ByVal S As String) As String
            Try
                Dim a = S.Trim.ToLower.Replace(vbTab, "").Replace(vbTab, "").Replace(vbCr, "").Replace(vbLf, "")  '<font color=#DD3333>
                If a.StartsWith("<font color=") Then
                    ' Only the five characters "<font" are dropped; for "<font color=#dd3333>" the
                    ' result is "color=#dd3333>", including the closing bracket.
                    Return a.Substring(5)
                End If
                ' A line that is not an opening font tag, or one that throws, yields the text form
                ' of FontColor instead.
                Return Me.FontColor.ToString
            Catch
                Return Me.FontColor.ToString
            End Try
        End Function

        ''' <summary>
        ''' 是否是代码段
        ''' </summary>
        ''' <param name="S"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function IsCode(ByVal S As String) As Boolean
            Try

                ' The checks run on S exactly as given, with no trimming or lowercasing, so "
                ' <code>" or "<CODE>" are not recognised.
                If S.StartsWith("<code>") Then Return True
                If S.StartsWith("</code>") Then Return True
                If S.StartsWith("</code>") Then Return True
                If S.StartsWith("</code>") Then Return True
                If S.StartsWith("<urlcode>") Then Return True
                If S.StartsWith("</urlcode>") Then Return True
                If S.StartsWith("<a>") Then Return True
                If S.StartsWith("</a>") Then Return True
                If S.StartsWith("<href>") Then Return True
                If S.StartsWith("</href>") Then Return True
                If S.StartsWith("<part>") Then Return True
                If S.StartsWith("</part>") Then Return True
                ' This prefix has no closing bracket, so "<page" followed by attributes also
                ' matches.
                If S.StartsWith("<page") Then Return True
                If S.StartsWith("</page>") Then Return True
                If S.StartsWith("<font color=") Then Return True
                If S.StartsWith("</font>") Then Return True
                If S.StartsWith("<title>") Then Return True
                If S.StartsWith("<opt type") Then Return True
                If S.StartsWith("</opt>") Then Return True
                If S.StartsWith("<item>") Then Return True
                If S.StartsWith("<img ") Then Return True
                If S.StartsWith("<img xy") Then Return True
                If S.StartsWith("</img>") Then Return True
                If S.StartsWith("<slider") Then Return True
                If S.StartsWith("<check") Then Return True
                If S.StartsWith("<submit") Then Return True
                If S.StartsWith("<menu") Then Return True
                If S.StartsWith("<button") Then Return True
                Return False
            Catch
                ' Any exception, such as S being Nothing, makes the string count as code rather
                ' than as plain text.
                Return True
            End Try

        End Function

    End Class

End Class
End Namespace
