' Fills a solid triangle that fits inside a rectangle and points right, up, left or down, onto a
' drawing surface passed as Object.
Imports System.Drawing.Drawing2D

Namespace ZENRILIN
Partial Friend Class CT图形图像

    ''' <summary>
    ''' Eight neighbour offsets in clockwise order on a y-down grid, from the upper-left cell around
    ''' to the left cell.
    ''' </summary>
    Private Shared NeighborOffsets() As Point = {New Point(-1, -1), New Point(0, -1), New Point(1, -1), New Point(1, 0), New Point(1, 1), New Point(0, 1), New Point(-1, 1), New Point(-1, 0)}

    Friend Shared Sub DrawTriangleArrow(ByVal 画布 As Object, ByVal 区域 As Rectangle, ByVal 填充色 As Color, ByVal 箭头方向 As 三角箭头方向)
        Try
            Dim gp As New GraphicsPath()

            Try
                Dim gppList As New List(Of Point)()
                Select Case 箭头方向
                    '三角形在矩形内
                    Case 三角箭头方向.右
                        gppList.Add(区域.Location)
                        ' The tip sits at mid-height, and CInt rounds the half to even: Top 20 and
                        ' Height 5 give 22.5, which becomes 22.
                        gppList.Add(New Point(区域.Left + 区域.Width, CInt(区域.Top + 区域.Height / 2)))
                        gppList.Add(New Point(区域.Left, 区域.Bottom))
                    Case 三角箭头方向.上
                        gppList.Add(New Point(区域.Left, 区域.Top + 区域.Height))
                        gppList.Add(New Point(CInt(区域.Left + 区域.Width / 2), 区域.Top))
                        gppList.Add(New Point(区域.Left + 区域.Width, 区域.Top + 区域.Height))
                    Case 三角箭头方向.左
                        gppList.Add(New Point(区域.Left + 区域.Width, 区域.Top))
                        gppList.Add(New Point(区域.Left + 区域.Width, 区域.Top + 区域.Height))
                        gppList.Add(New Point(区域.Left, CInt(区域.Top + 区域.Height / 2)))
                    Case 三角箭头方向.下
                        gppList.Add(New Point(区域.Left, 区域.Top))
                        gppList.Add(New Point(区域.Left + 区域.Width, 区域.Top))
                        gppList.Add(New Point(CInt(区域.Left + 区域.Width / 2), 区域.Bottom))
                End Select
                gp.AddPolygon(gppList.ToArray())
                ' Because the surface is typed Object, FillPath is bound at run time.
                Using 画刷 As New SolidBrush(填充色)
                    画布.FillPath(画刷, gp)
                End Using
            Finally
                ' The path is disposed here even when filling throws, before the outer handler
                ' discards the exception.
                If gp IsNot Nothing Then
                    gp.Dispose()
                End If
            End Try
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
