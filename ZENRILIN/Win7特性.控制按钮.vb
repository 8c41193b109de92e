Namespace ZENRILIN
    Partial Public Class Win7特性
        Partial Public Class 任务栏特效
            Partial Public Class 任务栏缩略图

                ''' <summary>The button's picture, tooltip and command id that BuildThumbButton (Win7特性.vb) hands to the taskbar.</summary>
                Partial Public Class 控制按钮
                    Public Property 图标 As System.Drawing.Bitmap
                    Public Property 提示文本 As String
                    ''' <summary>按钮被点击时任务栏回传的编号</summary>
                    Public Property ID As Integer
                End Class

            End Class
        End Class
    End Class
End Namespace
