' Builds one output string from a list of text items and recognizes bracketed control markers in
' raw strings. MakeOutText joins each item's ColorText into _OutputText in list order. Each _Is*
' test normalizes a string the same way (trim, upper-case, strip two fixed substrings) and then
' checks it for one marker.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Namespace ZENRILIN
Partial Public Class 图形图像
    Partial Public Class 彩色文字图像
        ''' <summary>
        ''' These are the ordered items whose ColorText values make up _OutputText. If this is
        ''' Nothing, reading Count throws, the exception is caught, and _OutputText stays empty.
        ''' </summary>
        Private _items As List(Of StringItem)
        Private _OutputText As String
        Private Sub MakeOutText()
            Try
                Dim i As StringItem

                Dim Start As Integer
                Dim _End As Integer

                ' Reset before appending so that repeated calls rebuild the text instead of adding
                ' to it. If a later step throws, the exception is swallowed and _OutputText keeps
                ' whatever was appended so far.
                _OutputText = ""

                ' This is the inclusive upper bound. With zero items the loop does not run and the
                ' result is an empty string.
                _End = Me._items.Count - 1
                For Start = 0 To _End
                    i = Me._items(Start)
                    _OutputText &= i.ColorText
                Next
            Catch ex As Exception

            End Try
        End Sub

        Private Function _IsCenterStart(S As String) As Boolean
            Try
                ' This is an exact comparison, so any text left after the marker gives False. Any
                ' exception, such as S being Nothing, also gives False.
                If S.Trim.ToUpper.Replace("<unreadable>", "").Replace("<unreadable>", "") = "【中开始】" Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function
        Private Function _IsCenterEnd(ByVal S As String) As Boolean
            Try
                ' Same exact-match rule as the start marker, returned directly.
                Return S.Trim.ToUpper.Replace("<unreadable>", "").Replace("<unreadable>", "") = "【中结束】"
            Catch ex As Exception
                Return False
            End Try
        End Function
        Private Function _IsLineB(S As String) As Boolean
            Try
                ' Unlike the center tests, StartsWith lets text follow the marker: "【换行B】xyz"
                ' matches. The C, D and offset tests below work the same way.
                If S.Trim.ToUpper.Replace("<unreadable>", "").Replace("<unreadable>", "").StartsWith("【换行B】") Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function
        Private Function _IsLineC(S As String) As Boolean
            Try
                If S.Trim.ToUpper.Replace("<unreadable>", "").Replace("<unreadable>", "").StartsWith("【换行C】") Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function
        Private Function _IsLineD(S As String) As Boolean
            Try
                If S.Trim.ToUpper.Replace("<unreadable>", "").Replace("<unreadable>", "").StartsWith("【换行D】") Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function
        Private Function _IsOffsetY(S As String) As Boolean
            Try
                If S.Trim.ToUpper.Replace("<unreadable>", "").Replace("<unreadable>", "").StartsWith("【下标移】") Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class
End Class
End Namespace
