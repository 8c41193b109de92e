' Closure classes of the other version of 图形图像.彩色文字图像 (图形图像.旧版.绘制.vb, 图形图像.旧版.调整区域和块.vb), which stays out of
' the build with those files (README "Left out of the build").
Namespace ZENRILIN
    Partial Public Class 图形图像
        Partial Public Class 彩色文字图像

            ''' <summary>The text piece being laid out (图形图像.旧版.绘制.vb); a block matches when the piece's tag names it.</summary>
            Friend NotInheritable Class PageFilterScope
                Public Item As StringItem
                Public Filter As Func(Of 文本块, Boolean)
                Public Sub New(other As PageFilterScope)
                    If other IsNot Nothing Then Item = other.Item : Filter = other.Filter
                End Sub
                Friend Function MatchesBlock(b As 文本块) As Boolean
                    Return CStr(CObj(Item).Tag).Contains(b.名称)
                End Function
            End Class

            ''' <summary>A block of the same name as the new one (图形图像.旧版.调整区域和块.vb).</summary>
            Friend NotInheritable Class BlockMatcher
                Public Target As 文本块
                Friend Function IsSameName(b As 文本块) As Boolean
                    Return b.名称 = Target.名称
                End Function
            End Class
        End Class
    End Class

End Namespace
