Imports ZENRILIN.神扩展

''' <summary>ZENRILIN 神扩展 part 1 jobs: date text (J25).</summary>
Public Class ZenExt1Tests
    ''' <summary>J25: 24-hour text pads every part; 12-hour text shifts the hour and pads nothing; "年" always pads.</summary>
    <Fact>
    Public Sub DateTextPadsOnlyIn24HourMode()
        Dim d As New Date(2024, 3, 5, 14, 7, 9, 7)
        Assert.Equal("2024-03-05 14:07:09.007", d.年月日时分秒(包含毫秒部分:=True))
        Assert.Equal("2024-3-5 2:7:9", d.年月日时分秒(使用24小时制:=False))
        Assert.Equal("2024年03月05日", d.年月日("年", False))
    End Sub
End Class
