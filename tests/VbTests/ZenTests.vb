Imports ZENRILIN

Public Class ZenTests
    ''' <summary>J5: arrays to text (hex bytes) and the largest element.</summary>
    <Fact>
    Public Sub J5_ArrayToTextAndMaximum()
        Assert.Equal("0A FF", 解析转换.数组输出.数组转字串(New Byte() {10, 255}, " ", True))
        Assert.Equal("1,-2,3", 解析转换.数组输出.数组转字串(New Integer() {1, -2, 3}, ","))
        Assert.Equal(7D, 解析转换.求最大值.最大值(New Decimal() {-3D, 7D, 2.5D}))
    End Sub
End Class
