' Provides helpers that map a content-type string to an image format, show forms modally and
' translate the dialog result into the module's own return enum, append CRC checksums to strings
' or byte arrays, sum decimal values over row collections, and find a field by type through
' reflection. The checksum overloads delegate all arithmetic to the 打印机 helpers and only
' concatenate the result. The summing overloads hand each row to 遍历_高速无序 and collect into one
' captured total.
Imports ZENRILIN
Imports System.Drawing.Imaging
Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
  ''' <summary>根据ContentType取得图像格式</summary>
  Private Function ParseImageFormat(b As Object) As ImageFormat
    ' Input without a slash is never parsed and falls back to Bmp.
    If b.ToString.Contains("/") Then
      ' This list is used only in the exception message for unmatched subtypes.
      Dim 支持类型 As String = "image/bmp,image/gif,image/jpeg,image/pjpeg,image/png,image/x-icon,image/tiff,image/emf,image/wmf"
      支持类型.Split(","c)
      Dim 类型 As String = b.ToString.Trim
      ' Strips any header prefix. For example, "Content-Type: image/png" becomes " image/png", and
      ' the slash cut then leaves "png", which returns Png.
      If 类型.Contains(":") Then
        类型 = 类型.Substring(类型.IndexOf(":") + 1)
      End If
      类型 = 类型.Substring(类型.IndexOf("/") + 1).Trim
      ' Matching is case-sensitive, so "image/PNG" reaches Case Else and throws.
      Select Case 类型
        Case "jpeg", "pjpeg"
          Return ImageFormat.Jpeg
        Case "bmp"
          Return ImageFormat.Bmp
        Case "gif"
          Return ImageFormat.Gif
        Case "x-icon"
          Return ImageFormat.Icon
        Case "png"
          Return ImageFormat.Png
        Case "tiff"
          Return ImageFormat.Tiff
        Case "emf"
          Return ImageFormat.Emf
        Case "wmf"
          Return ImageFormat.Wmf
        Case Else
          Throw New Exception(String.Format("不支持的ContentType类型：{0}，请联系作者。支持类型：{1}", 类型, 支持类型))
      End Select
    Else
      Return ImageFormat.Bmp
    End If
  End Function

  Public Function 模态显示(F As Windows.Forms.Form) As 模态返回值
    Select Case F.ShowDialog
      ' None has no branch body, so it falls through to the 无 return after the Select.
      Case DialogResult.None
      Case DialogResult.Cancel
        Return 模态返回值.取消
      Case DialogResult.Abort
        Return 模态返回值.中止
      Case DialogResult.Retry
        Return 模态返回值.重试
      Case DialogResult.Ignore
        Return 模态返回值.忽略
      Case DialogResult.Yes
        Return 模态返回值.是
      Case DialogResult.No
        Return 模态返回值.否
      Case DialogResult.OK
        Return 模态返回值.确定
    End Select
    Return 模态返回值.无
  End Function

  Public Function 模态显示(F As Windows.Forms.Form, 所属窗体 As IWin32Window) As 模态返回值
    Select Case F.ShowDialog(所属窗体)
      Case DialogResult.None
      Case DialogResult.Cancel
        Return 模态返回值.取消
      Case DialogResult.Abort
        Return 模态返回值.中止
      Case DialogResult.Retry
        Return 模态返回值.重试
      Case DialogResult.Ignore
        Return 模态返回值.忽略
      Case DialogResult.No
        Return 模态返回值.否
      Case DialogResult.Yes
        Return 模态返回值.是
      Case DialogResult.OK
        Return 模态返回值.确定
    End Select
    Return 模态返回值.无
  End Function

  ''' <summary>
  ''' The checksum text comes from 打印机.CRC16_1021计算 and is appended, optionally after one space.
  ''' </summary>
  Public Function 追加CRC16校验(S As String, Optional 校验字符前插入空格 As Boolean = True) As String
    Return S &
    If(校验字符前插入空格, " ", "") & 打印机.CRC16_1021计算(S)
  End Function

  Public Function 追加CRC16校验(Bts As Byte(), Optional 校验字符前插入空格 As Boolean = True) As Byte()
    Dim S As New List(Of Byte)
    S.AddRange(Bts)
    ' The checksum bytes from the helper follow the original bytes unchanged.
    S.AddRange(打印机.CRC16_1021计算(Bts))
    Return S.ToArray
  End Function

  ''' <summary>
  ''' The CRC8 byte is rendered as two uppercase hex digits; a value of 10 appends "0A".
  ''' </summary>
  Public Function 追加CRC8校验(S As String, Optional 校验字符前插入空格 As Boolean = True) As String
    Return S &
    If(校验字符前插入空格, " ", "") & 打印机.CRC8_8005(打印机.字符串转字节(S)).ToString("X2")
  End Function

  Public Function 追加CRC8校验(Bts As Byte(), Optional 校验字符前插入空格 As Boolean = True) As Byte()
    Dim S As New List(Of Byte)
    S.AddRange(Bts)
    S.Add(打印机.CRC8_8005(Bts))
    Return S.ToArray
  End Function

  ''' <summary>
  ''' 反转 is passed straight through to the helper, which decides how the output is reversed.
  ''' </summary>
  Public Function 追加CRC16_1021校验(S As String, Optional 校验字符前插入空格 As Boolean = True, Optional 反转 As Boolean = False) As String
    Return S & If(校验字符前插入空格, " ", "") & 打印机.CRC16_1021计算(S, 反转)
  End Function

  Public Function 追加CRC16校_1021验(Bts As Byte(), Optional 校验字符前插入空格 As Boolean = True, Optional 反转 As Boolean = False) As Byte()
    Dim S As New List(Of Byte)
    S.AddRange(Bts)
    S.AddRange(打印机.CRC16_1021计算(Bts, 反转))
    Return S.ToArray
  End Function

  ''' <summary>计算所有行的指定列的和</summary>
  ''' <param name="取值">【行僵尸】</param>
  Public Function 求和(所有行 As DataRow(), 取值 As Func(Of DataRow, Decimal)) As Decimal
    Dim 合计 As Decimal
    ' Any exception is swallowed. The result is whatever 合计 held when it occurred, or 0 if no row
    ' was added.
    Try
      遍历_高速无序(所有行, Sub(R) 合计 += 取值(R))
    Catch ex As Exception
    End Try
    Return 合计
  End Function

  Public Function 求和(所有行 As DataGridViewRow(), 取值 As Func(Of DataGridViewRow, Decimal)) As Decimal
    Dim 合计 As Decimal
    Try
      遍历_高速无序(所有行, Sub(R) 合计 += 取值(R))
    Catch ex As Exception
    End Try
    Return 合计
  End Function

  ''' <summary>计算所有行的指定列的和</summary>
  ''' <param name="取值">【行僵尸】</param>
  Public Function 求和(所有行 As DataRowCollection, 取值 As Func(Of DataRow, Decimal)) As Decimal
    Dim 合计 As Decimal
    Try
      遍历_高速无序(所有行, Sub(R As Object) 合计 += 取值(R))
    Catch ex As Exception
    End Try
    Return 合计
  End Function

  ''' <summary>计算所有行的指定列的和</summary>
  ''' <param name="取值">【行僵尸】</param>
  Public Function 求和(所有行 As DataGridViewRowCollection, 取值 As Func(Of DataGridViewRow, Decimal)) As Decimal
    Dim 合计 As Decimal
    Try
      遍历_高速无序(所有行, Sub(R As Object) 合计 += 取值(R))
    Catch ex As Exception
    End Try
    Return 合计
  End Function

  ''' <summary>生成列表</summary>
  Public Function 生成列表(Of T)(对象 As T()) As List(Of T)
    生成列表 = New List(Of T)
    生成列表.AddRange(对象)
  End Function

  ''' <summary>置顶到最前端</summary>
  Public Sub 置顶(窗体 As Form)
    窗体.TopMost = 是
  End Sub

  ''' <summary>取消置顶</summary>
  Public Sub 取消置顶(窗体 As Form)
    窗体.TopMost = 否
  End Sub

  ''' <summary>在目标对象的字段中找到第一个指定类型的字段值，找不到时返回默认值</summary>
  Public Function 找到(Of T)(ByVal 目标 As Object) As T
    ' Covers public and non-public instance fields, but GetFields with these flags does not return
    ' private fields declared on base types.
    Dim 泛型访问标识 As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
    Dim 类型 As Type = GetType(T)
    Dim 字段信息 As Reflection.FieldInfo() = 目标.GetType.GetFields(泛型访问标识)
    For Each item In 字段信息
      ' Uses exact type identity, so a field of a derived or interface type does not match T.
      If item.FieldType Is 类型 Then
        Return CType(item.GetValue(目标), T)
      End If
    Next
    ' Returns the default of T, which is Nothing for reference types and zero-valued for value
    ' types.
    Return Nothing
  End Function

End Module
End Namespace
