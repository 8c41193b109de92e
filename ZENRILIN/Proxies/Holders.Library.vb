' Call holders whose slots stand for routines of this library (README: "ZENRILIN: hidden strings
' and proxy sites"); see Holders.vb for the form. Built with the files whose routines they call.
Imports System.IO

Namespace ZENRILIN

#Region "Loops, waits and image effects of module 神扩展"
    ''' <summary>神扩展.循环 from a start to an end with a step and a delay between steps.</summary>
    Friend NotInheritable Class SteppedLoopRunner
        Friend Shared ReadOnly RunLoop As Action(Of Integer, Integer, Integer, Integer, Action(Of Integer)) = AddressOf 神扩展.神扩展.循环
        Friend Shared Sub Invoke(a As Integer, b As Integer, [step] As Integer, delay As Integer, body As Action(Of Integer), slot As Action(Of Integer, Integer, Integer, Integer, Action(Of Integer)))
            slot(a, b, [step], delay, body)
        End Sub
    End Class

    ''' <summary>神扩展.循环 from a start to an end.</summary>
    Friend NotInheritable Class LoopRunner
        Friend Shared ReadOnly RunLoop As Action(Of Integer, Integer, Action(Of Integer)) = AddressOf 神扩展.神扩展.循环
        Friend Shared Sub Invoke(a As Integer, b As Integer, body As Action(Of Integer), slot As Action(Of Integer, Integer, Action(Of Integer)))
            slot(a, b, body)
        End Sub
    End Class

    ''' <summary>神扩展.延时: waits the given milliseconds.</summary>
    Friend NotInheritable Class DelayRunner
        Friend Shared ReadOnly Delay As Action(Of Integer, Boolean) = AddressOf 神扩展.神扩展.延时
        Friend Shared Sub Run(ms As Integer, noBlock As Boolean, slot As Action(Of Integer, Boolean))
            slot(ms, noBlock)
        End Sub
    End Class

    ''' <summary>神扩展.透明: a copy of the image at an opacity from 0 to 1.</summary>
    Friend NotInheritable Class ImageFader
        Friend Shared ReadOnly WithOpacity As Func(Of Image, Single, Image) = Function(i, v) 神扩展.神扩展.透明(i, v)
        Friend Shared Function Invoke(i As Image, v As Single, slot As Func(Of Image, Single, Image)) As Image
            Return slot(i, v)
        End Function
    End Class

    Friend NotInheritable Class BitmapFader
        Friend Shared ReadOnly WithOpacity As Func(Of Bitmap, Single, Bitmap) = Function(b, v) 神扩展.神扩展.透明(b, v)
        Friend Shared Function Invoke(b As Bitmap, v As Single, slot As Func(Of Bitmap, Single, Bitmap)) As Bitmap
            Return slot(b, v)
        End Function
    End Class

    ''' <summary>神扩展.模糊 on the bitmap itself.</summary>
    Friend NotInheritable Class BitmapBlurrer
        Friend Shared ReadOnly Blur As Action(Of Bitmap, Integer) = Sub(b, r) 神扩展.神扩展.模糊(b, r)
        Friend Shared Sub Invoke(b As Bitmap, radius As Integer, slot As Action(Of Bitmap, Integer))
            slot(b, radius)
        End Sub
    End Class

    ''' <summary>神扩展.透明 drawn back onto the bitmap itself.</summary>
    Friend NotInheritable Class InPlaceFader
        Friend Shared ReadOnly WithOpacity As Action(Of Bitmap, Double) =
            Sub(b, opacity)
                Using faded As Bitmap = 神扩展.神扩展.透明(b, CSng(opacity)), g As Graphics = Graphics.FromImage(b)
                    g.Clear(Color.Transparent)
                    g.DrawImage(faded, 0, 0, b.Width, b.Height)
                End Using
            End Sub
        Friend Shared Sub Invoke(b As Bitmap, opacity As Double, slot As Action(Of Bitmap, Double))
            slot(b, opacity)
        End Sub
    End Class
#End Region

#Region "Tree views and amounts (module 神扩展, 神扩展/神扩展.控件与统计.vb)"
    ''' <summary>控件.TreeView控件: add the nodes of a path, or find the node at a path.</summary>
    Friend NotInheritable Class TreePathNodeHolder
        Friend Shared ReadOnly AddPath As Func(Of TreeView, String, TreeNode) = AddressOf 控件.TreeView控件.添加路径节点到TreeView
        Friend Shared ReadOnly FindPath As Func(Of TreeView, String, TreeNode) = AddressOf TreePathFinder.Find
        Friend Shared Function Invoke(t As TreeView, path As String, slot As Func(Of TreeView, String, TreeNode)) As TreeNode
            Return slot(t, path)
        End Function
    End Class

    Friend NotInheritable Class TreeExporter
        Friend Shared ReadOnly ExportPaths As Func(Of TreeView, String()) = AddressOf 控件.TreeView控件.导出TreeView节点
        Friend Shared Function Invoke(t As TreeView, slot As Func(Of TreeView, String())) As String()
            Return slot(t)
        End Function
    End Class

    ''' <summary>Saves the exported node paths to a file, or clears the children of the node at a path.</summary>
    Friend NotInheritable Class TreePathCommands
        Friend Shared ReadOnly SaveToFile As Action(Of TreeView, String) = Sub(t, target) File.WriteAllLines(target, 控件.TreeView控件.导出TreeView节点(t))
        Friend Shared ReadOnly ClearChildren As Action(Of TreeView, String) = AddressOf 控件.TreeView控件.清除指定路径节点的子节点
        Friend Shared Sub Invoke(t As TreeView, path As String, slot As Action(Of TreeView, String))
            slot(t, path)
        End Sub
    End Class

    ''' <summary>Adds the nodes of each path.</summary>
    Friend NotInheritable Class TreePathsAdder
        Friend Shared ReadOnly AddPaths As Action(Of TreeView, IEnumerable(Of String)) =
            Sub(t, paths)
                For Each p As String In paths
                    控件.TreeView控件.添加路径节点到TreeView(t, p)
                Next
            End Sub
        Friend Shared Sub Invoke(t As TreeView, paths As IEnumerable(Of String), slot As Action(Of TreeView, IEnumerable(Of String)))
            slot(t, paths)
        End Sub
    End Class

    ''' <summary>解析转换.金额转换.数字金额转人民币大写.</summary>
    Friend NotInheritable Class RmbAmountConverter
        Friend Shared ReadOnly ToUppercaseRmb As Func(Of Decimal, String) = AddressOf 解析转换.金额转换.数字金额转人民币大写
        Friend Shared Function Invoke(amount As Decimal, slot As Func(Of Decimal, String)) As String
            Return slot(amount)
        End Function
    End Class
#End Region

End Namespace
