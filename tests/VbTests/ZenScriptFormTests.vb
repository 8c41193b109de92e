Imports ZENRILIN
Imports ZENRILIN.神扩展

''' <summary>ZENRILIN jobs: Chinese script conversions (J5, J23), closing a host's mask (J16), the file drop helper (J22).</summary>
Public Class ZenScriptFormTests
    ''' <summary>J5, J23: simplified to traditional and back, character by character, both through 解析转换 and the string extensions.</summary>
    <Fact>
    Public Sub ChineseScriptConvertsBothWays()
        Assert.Equal("漢語發個", 解析转换.数组输出.简体转繁体("汉语发个"))
        Assert.Equal("汉语发个", 解析转换.数组输出.繁体转简体("漢語發個"))
        Assert.Equal("軟件設置", "软件设置".简体中文转繁体中文())
        Assert.Equal("软件设置", "軟件設置".转为简体中文())
    End Sub

    ''' <summary>J16: 关闭窗体遮罩 by host closes the mask shown on that host, which ends the mask's task.</summary>
    <Fact>
    Public Sub MaskClosesByHost()
        Dim 所见 As String = Nothing
        Using 宿主 As New Form With {.Size = New Size(300, 200)}
            宿主.Show()
            Using t As New Timer With {.Interval = 200}
                Dim 开始 = Date.Now
                AddHandler t.Tick, Sub()
                                       If 所见 Is Nothing Then
                                           所见 = 宿主.有窗体遮罩正在显示().ToString()
                                           控件.Form窗体.关闭窗体遮罩(宿主)
                                       ElseIf (Date.Now - 开始).TotalSeconds > 5 Then
                                           For Each f In Application.OpenForms.OfType(Of 遮罩层)().ToList()
                                               f.Close()
                                           Next
                                       End If
                                   End Sub
                t.Start()
                控件.Form窗体.显示窗体遮罩(宿主, "Loading", Color.White, Color.Black, 宿主.Font)
                Assert.True((Date.Now - 开始).TotalSeconds < 5)
            End Using
            Assert.Equal("True False", 所见 & " " & 宿主.有窗体遮罩正在显示())
        End Using
    End Sub

    ''' <summary>J22: files dropped on the helper's control come with 拖入文件 (an entry for all types takes every file); a drag that leaves raises nothing.</summary>
    <Fact>
    Public Sub DroppedFilesRaiseEvent()
        Using 面板 As New Panel
            Dim 助手 As New 控件.文件拖放助手(面板)
            助手.文件.Add("61_开始.bat")
            Dim 所见 As New List(Of String)
            AddHandler 助手.拖入文件, Sub(c, 文件列表) 所见.Add($"{c Is 面板} {String.Join(",", 文件列表)}")
            Dim 拖放 As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {"/tmp/a.txt", "/tmp/b.png"}), 0, 1, 1, DragDropEffects.All, DragDropEffects.None)
            Dim 发出 = Sub(方法 As String, e As EventArgs) GetType(Control).GetMethod(方法, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(面板, {e})
            发出("OnDragEnter", 拖放)
            Assert.Equal(DragDropEffects.Copy, 拖放.Effect)
            发出("OnDragDrop", 拖放)
            发出("OnDragEnter", 拖放)
            发出("OnDragLeave", EventArgs.Empty)
            发出("OnDragDrop", 拖放)
            Assert.Equal({"True /tmp/a.txt,/tmp/b.png"}, 所见)
        End Using
    End Sub
End Class
