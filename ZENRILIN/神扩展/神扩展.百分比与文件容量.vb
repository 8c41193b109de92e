' Collects small helpers in one partial module: searches that gather values of a given type from
' an object's fields or a control tree, year-boundary dates, percentage calculations, and
' byte-size text. Each numeric percentage overload guards a zero maximum before dividing and
' scales the ratio by 100. Each file-size overload widens its input to ULong and passes it, with
' False, to the shared converter 转换容量单位. It can then lower-case the text with the current culture.
' The text variant of 百分比 rounds the percentage, then trims or pads its fractional digits to a
' fixed count.
Imports System.Globalization
Imports System.Reflection

Namespace ZENRILIN.神扩展
    Partial Public Module 神扩展

#Region "从对象中获取指定类型的集合 - 扩展方法"
        ''' <summary>
        ''' Reads only instance fields declared on the runtime type of 目标, public and non-public. It
        ''' keeps those whose declared type is exactly T, so fields typed as a subclass or interface
        ''' of T are skipped. A null 目标 throws.
        ''' </summary>
        Function 找到所有(Of T)(ByVal 目标 As Object) As List(Of T)
            Dim 返回值 As New List(Of T)
            Dim 类型过滤器 As Type = GetType(T)
            Dim 所有字段 = 目标.GetType.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
            For Each 当前字段 In 所有字段
                If 当前字段.FieldType Is 类型过滤器 Then
                    返回值.Add(当前字段.GetValue(目标))
                End If
            Next
            Return 返回值
        End Function
        ''' <summary>
        ''' Walks the control tree depth first, adding each match before its descendants; TypeOf
        ''' also matches subclasses of T.
        ''' </summary>
        Function 找到所有(Of T)(ByVal C As Control, Optional 查找时也从子级控件查找 As Boolean = True) As List(Of T)
            ' With no child controls the If is skipped and the function ends without a Return, so
            ' the caller gets Nothing rather than an empty list.
            If C.Controls.Count Then
                Try
                    Dim 返回值 As New List(Of T)
                    For Each 当前控件 As Control In C.Controls
                        If TypeOf 当前控件 Is T Then
                            返回值.Add(CObj(当前控件))
                        End If
                        If 查找时也从子级控件查找 AndAlso 当前控件.HasChildren Then
                            Dim 子级结果 As List(Of T) = 找到所有(Of T)(当前控件, 查找时也从子级控件查找)
                            If 子级结果 IsNot Nothing Then 返回值.AddRange(子级结果)
                        End If
                    Next
                    Return 返回值
                Catch ex As Exception
                    Return Nothing
                End Try
            End If
        End Function
#End Region

#Region "计算本年第一天/本年最后一天 - 扩展方法"
        Public Function 本年最后一天(ByVal 日期 As Date) As Date
            ' Steps to January 1 of the next year and back one day, which always lands on December
            ' 31. The time of day is dropped, and year 9999 throws because year 10000 cannot be
            ' built.
            Return New Date(日期.Year + 1, 1, 1).AddDays(-1)
        End Function

        Public Function 本年第一天(ByVal 日期 As Date) As Date
            Return New Date(日期.Year, 1, 1)
        End Function

#End Region

#Region "计算百分比 - 扩展方法"
        ''' <summary>
        ''' VB's / operator divides in Double, so 3 of 8 gives 0.375 × 100 = 37.5. A zero maximum
        ''' returns 0 instead of an infinity or NaN.
        ''' </summary>
        Public Function 百分比(ByVal 当前值 As Short, ByVal 最大值 As Short) As Single
            If 最大值 = 0 Then
                Return 0
            End If
            Return CSng(当前值 / 最大值 * 100)
        End Function
        Public Function 百分比(ByVal 当前值 As UShort, ByVal 最大值 As UShort) As Single
            If 最大值 = 0 Then
                Return 0
            End If
            Return CSng(当前值 / 最大值 * 100)
        End Function
        Public Function 百分比(ByVal 当前值 As Integer, ByVal 最大值 As Integer) As Single
            If 最大值 = 0 Then
                Return 0
            End If
            Return CSng(当前值 / 最大值 * 100)
        End Function
        Public Function 百分比(ByVal 当前值 As UInteger, ByVal 最大值 As UInteger) As Single
            If 最大值 = 0 Then
                Return 0
            End If
            Return CSng(当前值 / 最大值 * 100)
        End Function
        Public Function 百分比(ByVal 当前值 As Long, ByVal 最大值 As Long) As Single
            If 最大值 = 0 Then
                Return 0
            End If
            Return CSng(当前值 / 最大值 * 100)
        End Function
        Public Function 百分比(ByVal 当前值 As ULong, ByVal 最大值 As ULong) As Single
            If 最大值 = 0 Then
                Return 0
            End If
            Return CSng(当前值 / 最大值 * 100)
        End Function
        Public Function 百分比(ByVal 当前值 As Byte, ByVal 最大值 As Byte) As Single
            If 最大值 = 0 Then
                Return 0
            End If
            Return CSng(当前值 / 最大值 * 100)
        End Function
        Public Function 百分比(ByVal 当前值 As SByte, ByVal 最大值 As SByte) As Single
            If 最大值 = 0 Then
                Return 0
            End If
            Return CSng(当前值 / 最大值 * 100)
        End Function
        ''' <summary>
        ''' Dividing an Integer by a Decimal is done in Decimal, so the ratio keeps Decimal
        ''' precision until the final CSng.
        ''' </summary>
        Public Function 百分比(ByVal 当前值 As SByte, ByVal 最大值 As Decimal) As Single
            If 最大值 = 0 Then
                Return 0
            End If
            Return CSng(((CInt(当前值) / 最大值) * 100))
        End Function
        Public Function 百分比(ByVal 当前值 As SByte, ByVal 最大值 As Single) As Single
            If 最大值 = 0 Then
                Return 0
            End If
            Return CSng(当前值 / 最大值 * 100)
        End Function
        Public Function 百分比(ByVal 当前值 As SByte, ByVal 最大值 As Double) As Single
            If 最大值 = 0 Then
                Return 0
            End If
            Return CSng(当前值 / 最大值 * 100)
        End Function
#End Region

#Region "将 文件容量的 字节 值转换为 Auto 单位的其他值。此处请传入当前 控件在Invoke后 的 文件容量的长度值 - 扩展方法"

        ''' <summary>
        ''' CULng throws OverflowException on a negative value, so only non-negative sizes get
        ''' through; the unsigned overloads widen implicitly.
        ''' </summary>
        Public Function 转文件容量单位(ByVal 当前值 As Short, Optional ByVal 小写 As Boolean = False) As String
            Dim 临时处理 As String
            临时处理 = 转换容量单位(CULng(当前值), False)
            If 小写 Then Return 临时处理.ToLower(CultureInfo.CurrentCulture) '全部小写
            Return 临时处理
        End Function
        Public Function 转文件容量单位(ByVal 当前值 As UShort, Optional ByVal 小写 As Boolean = False) As String
            Dim 临时处理 As String
            临时处理 = 转换容量单位(当前值, False)
            If 小写 Then Return 临时处理.ToLower(CultureInfo.CurrentCulture) '全部小写
            Return 临时处理
        End Function
        Public Function 转文件容量单位(ByVal 当前值 As Integer, Optional ByVal 小写 As Boolean = False) As String
            Dim 临时处理 As String
            临时处理 = 转换容量单位(CULng(当前值), False)
            If 小写 Then Return 临时处理.ToLower(CultureInfo.CurrentCulture) '全部小写
            Return 临时处理
        End Function
        Public Function 转文件容量单位(ByVal 当前值 As UInteger, Optional ByVal 小写 As Boolean = False) As String
            Dim 临时处理 As String
            临时处理 = 转换容量单位(当前值, False)
            If 小写 Then Return 临时处理.ToLower(CultureInfo.CurrentCulture) '全部小写
            Return 临时处理
        End Function
        Public Function 转文件容量单位(ByVal 当前值 As Long, Optional ByVal 小写 As Boolean = False) As String
            Dim 临时处理 As String
            临时处理 = 转换容量单位(CULng(当前值), False)
            If 小写 Then Return 临时处理.ToLower(CultureInfo.CurrentCulture) '全部小写
            Return 临时处理
        End Function
        Public Function 转文件容量单位(ByVal 当前值 As ULong, Optional ByVal 小写 As Boolean = False) As String
            Dim 临时处理 As String
            临时处理 = 转换容量单位(当前值, False)
            If 小写 Then Return 临时处理.ToLower(CultureInfo.CurrentCulture) '全部小写
            Return 临时处理
        End Function
        ''' <summary>
        ''' CULng rounds fractional Decimal, Double and Single sizes to the nearest whole byte, with
        ''' halves going to the even neighbour.
        ''' </summary>
        Public Function 转文件容量单位(ByVal 当前值 As Decimal, Optional ByVal 小写 As Boolean = False) As String
            Dim 临时处理 As String
            临时处理 = 转换容量单位(CULng(当前值), False)
            If 小写 Then Return 临时处理.ToLower(CultureInfo.CurrentCulture) '全部小写
            Return 临时处理
        End Function
        Public Function 转文件容量单位(ByVal 当前值 As Double, Optional ByVal 小写 As Boolean = False) As String
            Dim 临时处理 As String
            临时处理 = 转换容量单位(CULng(当前值), False)
            If 小写 Then Return 临时处理.ToLower(CultureInfo.CurrentCulture) '全部小写
            Return 临时处理
        End Function
        Public Function 转文件容量单位(ByVal 当前值 As Single, Optional ByVal 小写 As Boolean = False) As String
            Dim 临时处理 As String
            临时处理 = 转换容量单位(CULng(当前值), False)
            If 小写 Then Return 临时处理.ToLower(CultureInfo.CurrentCulture) '全部小写
            Return 临时处理
        End Function

#End Region

#Region "计算百分比并保留指定小数位 - 扩展方法"
        ''' <summary>
        ''' A call with only two Short arguments resolves to the Single overload above, because VB
        ''' prefers the candidate that needs no optional defaults. Passing 保留小数位 explicitly selects
        ''' this one.
        ''' </summary>
        Public Function 百分比(ByVal 当前值 As Short, ByVal 最大值 As Short, Optional ByVal 保留小数位 As UInteger = 2) As String
            ' A value above Integer.MaxValue makes CInt throw, and Math.Round below accepts only 0
            ' to 15 digits.
            Dim 位数 As Integer = CInt(保留小数位)
            If 最大值 = 0 Then
                Return "" & If(保留小数位 = 0, "", "" & StrDup(位数, ""))
            End If
            ' Math.Round uses banker's rounding by default. With 2 digits, 1 of 3 gives 33.333…
            ' and rounds to 33.33.
            Dim 结果值 As Double = Math.Round(当前值 / 最大值 * 100, 位数)
            Dim 结果文本 As String = 结果值.ToString
            If Not 结果文本.Contains("") Then
                结果文本 = 结果文本 & ""
            End If
            Dim 分段 As String() = 结果文本.Split("."c)
            Dim 小数部分 As String = 分段(1)
            If String.IsNullOrEmpty(小数部分) Then
                小数部分 = ""
            End If
            ' Forces the fractional text to exactly 位数 characters. For example, 1 of 8 with 2
            ' digits rounds to 12.5, and its "5" is padded to "50".
            If 小数部分.Length > 位数 Then
                小数部分 = 小数部分.Substring(0, 位数)
            ElseIf 小数部分.Length < 位数 Then
                小数部分 = 小数部分.PadRight(位数, "0"c)
            End If
            Dim 返回文本 As String = "" & 分段(0)
            If 位数 <> 0 Then
                返回文本 = String.Format("", 返回文本, 小数部分)
            End If
            Return 返回文本
        End Function
#End Region

    End Module
End Namespace
