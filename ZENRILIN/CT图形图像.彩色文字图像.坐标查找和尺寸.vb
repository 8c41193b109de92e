' Hit-tests a point against three collections of clickable regions and returns the first entry in
' list order whose rectangle contains it, or Nothing when none does or any exception is raised.
' Also rewrites access-key ampersands into bracketed letters, and keeps size properties whose
' reported total only grows. Also gathers an item's text up to a section marker.
Namespace ZENRILIN
Partial Class CT图形图像
    Partial Public Class 彩色文字图像
        Friend Function 获取指定坐标的链接(P As Point) As 链接
            Try
                If LinkList Is Nothing = False Then
                    For Each M As 链接 In LinkList
                        If M Is Nothing = False AndAlso M.Regions Is Nothing = False Then
                            For Each ss As Rectangle In M.Regions
                                ' A link may own several rectangles, so it matches if any one
                                ' contains the point; where links overlap, the earlier one in
                                ' LinkList wins.
                                If ss.Contains(P) Then
                                    Return M
                                End If
                            Next
                        End If
                    Next
                End If
                Return Nothing
            Catch EX As Exception
                Return Nothing
            End Try
        End Function

        Friend Function 获取指定坐标的链接编辑(P As Point) As 链接编辑
            Try
                ' There is no Nothing check here, so a Nothing list or a Nothing entry throws
                ' inside the Try and the method returns Nothing.
                For Each M As 链接编辑 In LinkEditorList
                    For Each ss As Rectangle In M.位置
                        If ss.Contains(P) Then Return M
                    Next
                Next
                Return Nothing
            Catch EX As Exception
                Return Nothing
            End Try
        End Function
        Friend Function 获取指定坐标的图像链接(P As Point) As 图像链接
            Try
                If LinkImgList Is Nothing = False Then
                    For Each M As 图像链接 In LinkImgList
                        ' Each image link has one Area, so only that rectangle is tested.
                        If M.Area.Contains(P) Then Return M
                    Next
                    Return Nothing
                End If
                Return Nothing
            Catch EX As Exception
                Return Nothing
            End Try
        End Function
        Private Function __处理访问键符号(S As String) As String
            Try
                Dim RE As String
                If S.Contains("&") Then
                    RE = S
                    ' Each pass replaces the first remaining ampersand with its following
                    ' character in brackets; for example, "&File" becomes "[F]ile".
                    Do While RE.Contains("&")
                        Dim XX As Integer = RE.IndexOf("&")
                        ' A trailing ampersand makes Substring(XX + 1, 1) throw, and the Catch
                        ' then returns the input unchanged.
                        RE = RE.Substring(0, XX) & "[" & RE.Substring(XX + 1, 1) & "]" & RE.Substring(XX + 2)
                    Loop
                    Return RE
                Else
                    Return S
                End If
            Catch ex As Exception
                Return S
            End Try
        End Function
        ''' <summary>
        ''' 链接热点颜色
        ''' </summary>
        Public Property 链接热点颜色 As Color
            Get
                Return _LinkHoverColor
            End Get
            Set(value As Color)
                _LinkHoverColor = value
            End Set
        End Property

        ''' <summary>
        ''' 上次绘制总尺寸
        ''' </summary>
        Public ReadOnly Property 上次绘制总尺寸 As Size
            Get
                Return New Size(最小宽度, 最小高度)
            End Get
        End Property
        ''' <summary>
        ''' 总宽度
        ''' </summary>
        Friend Property SizeWidth As Integer
            Get
                Return _SizeWidth
            End Get
            Set(value As Integer)
                _SizeWidth = value
                ' 最小宽度 is raised but never lowered here, so after setting 300 and then 200,
                ' SizeWidth reads 200 while 上次绘制总尺寸 still reports width 300.
                If _SizeWidth > 最小宽度 Then 最小宽度 = _SizeWidth
            End Set
        End Property
        ''' <summary>
        ''' 总高度
        ''' </summary>
        Friend Property SizeHeight As Integer
            Get
                Return _SizeHeight
            End Get
            Set(value As Integer)
                _SizeHeight = value
                ' 最小高度 follows the same grow-only rule as the width.
                If _SizeHeight > 最小高度 Then 最小高度 = _SizeHeight
            End Set
        End Property

        Private Function GetCenterStringFromStartToEnd(ByVal Current As StringItem) As String
            Dim Str As String = ""
            Dim A As New List(Of String)
            Dim Ly As Integer = -1
            For I As Integer = 0 To _items.Count - 1
                Dim C As StringItem = _items.Item(I)
                ' Equals locates the first matching item, and collection starts there; a missing
                ' item yields an empty string.
                If C.Equals(Current) Then
                    Ly = I
                    Exit For
                End If
            Next
            If Ly = -1 Then Return Str
            Dim Found As Boolean = False
            ' Characters from the found item and the items after it are joined until "§" appears;
            ' for items "ab" and "c§d" the result is "abc". Found stops the outer loop on its next
            ' pass.
            For I As Integer = Ly To _items.Count - 1
                If Found Then Exit For
                ' Len returns 0 for a Nothing value, so such an item adds no characters.
                For J As Integer = 0 To Len(_items.Item(I).Value) - 1
                    Dim c As String = _items.Item(I).Value.Substring(J, 1)
                    If c = "§" OrElse c = "" Then
                        Found = True
                        Exit For
                    Else
                        A.Add(c)
                    End If
                Next
            Next
            Str = Join(A.ToArray(), "")
            Return Str
        End Function
    End Class
End Class
End Namespace
