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

    ''' <summary>J11: setting an entry through the dictionary's default property changes its value.</summary>
    <Fact>
    Public Sub IniEntrySetThroughDefaultProperty()
        Dim d As New DORVAZO.IniDictionary(Of Integer)
        d.添加或设置("b", 1)
        d("b") = New DORVAZO.键值(Of Integer) With {.键名称 = "b", .值 = 5}
        Assert.Equal(5, d("b").值)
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
        <TypeConverter(GetType(设置.方式列表))>
        Public Property 方式 As String

        Public Class 方式列表
            Inherits 字符串列表属性编辑器
            Public Sub New()
                MyBase.New({"串口", "网络"})
            End Sub
        End Class
    End Class

    ''' <summary>J29: a property's string-list converter gives the grid its listed values only.</summary>
    <Fact>
    Public Sub StringListConverterOffersOnlyItsValues()
        Dim 转换器 = TypeDescriptor.GetProperties(GetType(设置))("方式").Converter
        Assert.True(转换器.GetStandardValuesExclusive())
        Assert.Equal({"串口", "网络"}, 转换器.GetStandardValues().Cast(Of String)().ToArray())
    End Sub

    ''' <summary>J30: "真" parses to the true state (1, shown as 真, equal to "真"); other text is refused.</summary>
    <Fact>
    Public Sub TriStateParsesTrueAndRefusesOtherText()
        Dim v = 三态值.Parse("真")
        Assert.Equal(1, CInt(v))
        Assert.Equal("真", v.ToString())
        Assert.True(v = "真")
        Assert.Throws(Of InvalidCastException)(Sub() 三态值.Parse("x"))
    End Sub

    ''' <summary>J30: a false value equals "假" and "0" and not another state's text; the unknown value equals "-1".</summary>
    <Fact>
    Public Sub TriStateComparesWithEachStatesTexts()
        Dim f As 三态值 = "假"
        Assert.True(f = "假")
        Assert.True(f = "0")
        Assert.False(f = "真")
        Assert.True(f <> "1")
        Assert.True(三态值.Parse("未知") = "-1")
    End Sub
End Class
