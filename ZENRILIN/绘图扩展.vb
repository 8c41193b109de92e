' The Graphics.DrawString form CALNONOR's plain-text path calls (CALNONOR.设计时绘制.vb, .绘制和点击.vb) and no file declares.
Imports System.Runtime.CompilerServices

Namespace ZENRILIN
    Friend Module 绘图扩展
        ''' <summary>
        ''' Draws 文本 in 区域 in 文字颜色; a visible 描边颜色 first draws it one pixel around in that colour.
        ''' </summary>
        <Extension>
        Friend Sub DrawString(G As Graphics, 文本 As String, 字体 As Font, 区域 As Rectangle, 文字颜色 As Color, 描边颜色 As Color, 格式 As StringFormat)
            If 描边颜色.A <> 0 Then
                Using 笔刷 As New SolidBrush(描边颜色)
                    For Each 偏移 As Point In {New Point(-1, 0), New Point(1, 0), New Point(0, -1), New Point(0, 1)}
                        Dim 位置 As Rectangle = 区域
                        位置.Offset(偏移)
                        G.DrawString(文本, 字体, 笔刷, 位置, 格式)
                    Next
                End Using
            End If
            Using 笔刷 As New SolidBrush(文字颜色)
                G.DrawString(文本, 字体, 笔刷, 区域, 格式)
            End Using
        End Sub
    End Module
End Namespace
