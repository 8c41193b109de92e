' Turns a comma-separated link specification into a 链接 object, and a named entry into a 链接编辑.
' _GetLink cleans the input, checks a prefix, and takes the text and target from the first two
' comma fields. It asks GetLinkColor for a colour read from the raw string and GetLinktip for a
' caption from the split fields. The parsers swallow exceptions and fall back to defaults: a
' partly filled 链接, Color.Empty, an empty string or True.
Namespace ZENRILIN
    Partial Friend Class CT图形图像
        Partial Public Class 彩色文字图像
            ''' <summary>
            ''' _it is returned even when the prefix check fails or a step throws, so callers get
            ''' whatever fields were set before the failure.
            ''' </summary>
            Private Function _GetLink(S As String) As 链接
                Dim _it As New 链接
                Try
                    ' The first decoded marker is removed twice, before and after the other two.
                    Dim vblink As String = S.Trim.Replace(IntConstOps.DecodeString(1684, IntConstOps.Table), "").Replace(IntConstOps.DecodeString(2534, IntConstOps.Table), "").Replace(IntConstOps.DecodeString(522, IntConstOps.Table), "").Replace(IntConstOps.DecodeString(1684, IntConstOps.Table), "")
                    ' The loop repeats the inner removal while the marker tested in the condition
                    ' remains; a pending thread abort is its only other exit.
                    While vblink.Contains(IntConstOps.DecodeString(1684, IntConstOps.Table))
                        If System.Threading.Thread.CurrentThread.ThreadState = System.Threading.ThreadState.AbortRequested Then Exit While
                        vblink = vblink.Replace(IntConstOps.DecodeString(5968, IntConstOps.Table), "")
                    End While
                    If vblink.ToLower.StartsWith(IntConstOps.DecodeString(30572, IntConstOps.Table)) Then
                        With _it
                            If vblink.Contains(IntConstOps.DecodeString(2764, IntConstOps.Table)) Then
                                ' If the split yields a single field, x(1) throws and the Catch
                                ' returns _it with only Text set.
                                Dim x() As String = vblink.Split(","c)
                                .Text = x(0).Substring(5)
                                Dim vbtarget As String = x(1).ToLower.Trim
                                ' The two decoded prefixes excluded here are the same markers
                                ' GetLinkColor uses to bound the colour, and the second one marks
                                ' the caption in GetLinktip.
                                If Not vbtarget.StartsWith(IntConstOps.DecodeString(30416, IntConstOps.Table)) AndAlso Not vbtarget.StartsWith(IntConstOps.DecodeString(30676, IntConstOps.Table)) Then
                                    .Target = vbtarget
                                End If
                                ' The colour is read from the original S, so the markers stripped
                                ' from vblink are still present when it is searched.
                                .LinkColor = GetLinkColor(S)
                                .Caption = GetLinktip(x)
                                ' Every matching field overwrites Enabled, so the last one wins;
                                ' with none, Enabled keeps its default.
                                For Each val As String In x
                                    If val.ToLower.StartsWith(IntConstOps.DecodeString(30688, IntConstOps.Table)) Then
                                        .Enabled = val.Substring(8).Trim.ToLower = IntConstOps.DecodeString(6810, IntConstOps.Table)
                                    End If
                                Next
                            Else
                                .Text = vblink.Substring(5)
                            End If
                        End With
                    End If
                Catch ex As Exception
                End Try
                Return _it
            End Function

            ''' <summary>
            ''' When the decoded separator is absent, IndexOf gives -1, so +1 makes the Name the
            ''' whole trimmed string.
            ''' </summary>
            Private Function _GetLinkEditor(S As String) As 链接编辑
                Return New 链接编辑 With {
                    .Name = S.Substring(S.IndexOf(IntConstOps.DecodeString(1034, IntConstOps.Table)) + 1).Trim
                }
            End Function

            ''' <summary>
            ''' The first matching field decides the result: it is False only when the value after
            ''' eight characters equals one of two decoded words, and True otherwise, including on
            ''' error.
            ''' </summary>
            Private Function GetLinkEnabled(SP() As String) As Boolean
                Try
                    For Each vb As String In SP
                        If vb.ToLower.Trim.StartsWith(IntConstOps.DecodeString(30688, IntConstOps.Table)) Then
                            Dim VB文 As String = vb.Substring(8).Trim.ToLower
                            Return VB文 <> IntConstOps.DecodeString(2934, IntConstOps.Table) AndAlso VB文 <> IntConstOps.DecodeString(2920, IntConstOps.Table)
                        End If
                    Next
                    Return True
                Catch ex As Exception
                    Return True
                End Try
            End Function

            ''' <summary>
            ''' Reads the text starting six characters after the first marker, up to the next
            ''' closing marker, and expects three comma-separated numbers.
            ''' </summary>
            Private Function GetLinkColor(S As String) As System.Drawing.Color
                Dim vbsp() As String
                Dim vbrgb As String
                Dim myr, myg, myb As Integer
                Try
                    vbrgb = S.ToLower.Trim
                    If vbrgb.Contains(IntConstOps.DecodeString(30416, IntConstOps.Table)) Then
                        vbrgb = vbrgb.Substring(vbrgb.IndexOf(IntConstOps.DecodeString(30416, IntConstOps.Table)) + 6)
                        If vbrgb.Contains(IntConstOps.DecodeString(30676, IntConstOps.Table)) Then
                            vbrgb = vbrgb.Substring(0, vbrgb.IndexOf(IntConstOps.DecodeString(30676, IntConstOps.Table)))
                        End If
                        vbsp = vbrgb.Split(","c)
                        If vbsp.Length = 3 Then
                            For Each vb As String In vbsp
                                ' Any non-numeric part gives Color.Empty; CInt rounds fractions to
                                ' even, so "12.5" becomes 12.
                                If Not IsNumeric(vb) Then Return System.Drawing.Color.Empty
                            Next
                            myr = CInt(vbsp(0).Trim)
                            myg = CInt(vbsp(1).Trim)
                            myb = CInt(vbsp(2).Trim)
                            ' Each channel is clamped to 0–255, so "12, 300, -5" yields RGB (12,
                            ' 255, 0).
                            If myr < 0 Then myr = 0
                            If myr > 255 Then myr = 255
                            If myg < 0 Then myg = 0
                            If myg > 255 Then myg = 255
                            If myb < 0 Then myb = 0
                            If myb > 255 Then myb = 255
                            Return System.Drawing.Color.FromArgb(myr, myg, myb)
                        Else
                            Return System.Drawing.Color.Empty
                        End If
                    Else
                        Return System.Drawing.Color.Empty
                    End If
                Catch ex As Exception
                    Return System.Drawing.Color.Empty
                End Try
            End Function

            Private Function GetLinktip(SP() As String) As String
                Try
                    For Each vb As String In SP
                        ' Only the first field starting with the marker counts. Substring counts
                        ' from the untrimmed field, so leading spaces shorten what is skipped.
                        If vb.ToLower.Trim.StartsWith(IntConstOps.DecodeString(30676, IntConstOps.Table)) Then
                            Return vb.Substring(4).Trim.ToLower
                        End If
                    Next
                    Return ""
                Catch ex As Exception
                    Return ""
                End Try
            End Function
        End Class
    End Class
End Namespace
