Imports System.ComponentModel
Imports System.Drawing.Design
Imports ZENRILIN
Imports ZENRILIN.神扩展
Imports ZENRILIN.神扩展.神扩展

''' <summary>ZENRILIN jobs: INI dictionary and multi-value collections (J11), WinForms extensions (J22), PropertyGrid editors (J29), value types (J30).</summary>
Public Class ZenJobsTests
    ''' <summary>J11: a key set twice keeps one entry with the last value; the INI text is the section header and one line per key, ending in a line break; a two-value collection updates both values of a key.</summary>
    <Fact>
    Public Sub IniTextHasOneLinePerKeyAndPairsUpdate()
        Dim d As New DORVAZO.IniDictionary(Of Object)
        d.添加或设置("a", 1)
        d.添加或设置("b", "x")
        d.添加或设置("a", 2)
        Assert.Equal("[S]" & vbCrLf & "a = 2" & vbCrLf & "b = ""x""" & vbCrLf, d.生成INI字符串("S"))
        Dim c As New DORVAZO.DualValueEntryCollection(Of String, Integer)
        c.添加或设置("k", "v", 1)
        c.添加或设置("k", "w", 2)
        Assert.Equal("k=w,2", c.输出字符串())
    End Sub

    ''' <summary>J22: 弹出消息 shows a message box with the library's default title when none is given.</summary>
    <Fact>
    Public Sub MessageShowsInBoxWithDefaultTitle()
        Dim 所见 As String = Nothing
        Using t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       t.Stop()
                                       所见 = f.GetType().Name & " " & f.Text
                                       f.Close()
                                   Next
                               End Sub
            t.Start()
            弹出消息("hi")
        End Using
        Assert.Equal("MessageBoxForm 信息", 所见)
    End Sub

    Public Class 设置
        <Editor(GetType(文件选择属性编辑器), GetType(UITypeEditor))>
        Public Property 路径 As String
    End Class

    ''' <summary>J29: the file editor of a property opens a modal file dialog; the file chosen there becomes the value.</summary>
    <Fact>
    Public Sub FileEditorGivesChosenFile()
        Dim p = IO.Path.Combine(IO.Path.GetTempPath(), "zen_jobs_" & Guid.NewGuid().ToString("N") & ".txt")
        IO.File.WriteAllText(p, "x")
        Dim 编辑器 = CType(TypeDescriptor.GetProperties(GetType(设置))("路径").GetEditor(GetType(UITypeEditor)), UITypeEditor)
        Assert.Equal(UITypeEditorEditStyle.Modal, 编辑器.GetEditStyle())
        Dim 结果 As Object
        Using t As New Timer With {.Interval = 200}
            Dim 开始 = Date.Now
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       Dim 全部 = 所有控件(f)
                                       Dim 文件名 = 全部.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                                       If f.Text = "选择文件" AndAlso 文件名 IsNot Nothing Then
                                           t.Stop()
                                           文件名.Text = p
                                           全部.OfType(Of Button)().First(Function(b) b.Text.Contains("Open")).PerformClick()
                                       ElseIf (Date.Now - 开始).TotalSeconds > 10 Then
                                           f.Close()
                                       End If
                                   Next
                               End Sub
            t.Start()
            结果 = 编辑器.EditValue(Nothing, Nothing, "old")
        End Using
        IO.File.Delete(p)
        Assert.Equal(p, 结果)
    End Sub

    Private Shared Function 所有控件(c As Control) As List(Of Control)
        Dim 结果 As New List(Of Control)
        For Each 子 As Control In c.Controls
            结果.Add(子)
            结果.AddRange(所有控件(子))
        Next
        Return 结果
    End Function

    ''' <summary>J30: "真" parses to the true state (1, shown as 真, equal to "真"); other text is refused.</summary>
    <Fact>
    Public Sub TriStateParsesTrueAndRefusesOtherText()
        Dim v = 三态值.Parse("真")
        Assert.Equal(1, CInt(v))
        Assert.Equal("真", v.ToString())
        Assert.True(v = "真")
        Assert.Throws(Of InvalidCastException)(Sub() 三态值.Parse("x"))
    End Sub
End Class
