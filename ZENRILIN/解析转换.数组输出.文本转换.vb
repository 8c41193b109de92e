Imports System.Globalization

Namespace ZENRILIN
Partial Public Class 解析转换
    Partial Public Class 数组输出
        '把uint数组转换为数组元素的格式字符串
        Public Shared Function 数组转字串(ByVal Values As UInteger(), 分割符 As String) As String
            ' Every overload copies each element into a string list and joins the list with 分割符;
            ' the overloads differ only in how an element becomes text.
            Dim StringList As List(Of String)
            ' Only a null array throws. An empty array returns an empty string.
            If Values Is Nothing Then
                ' The base Exception type is thrown, so a caller can only catch it as a general
                ' Exception.
                Throw New Exception("数组为空")
            End If
            StringList = New List(Of String)
            For I As Integer = 0 To Values.Length - 1
                StringList.Add(Values(I).ToString)
            Next
            ' For {1, 2, 3} with "," the result is "1,2,3"; a one-element array gives that element
            ' alone, with no separator.
            Return String.Join(分割符, StringList.ToArray)
        End Function
        '把ulong数组转换为数组元素的格式字符串
        Public Shared Function 数组转字串(ByVal Values As ULong(), 分割符 As String) As String
            Dim StringList As List(Of String)
            If Values Is Nothing Then
                Throw New Exception("数组为空")
            End If
            StringList = New List(Of String)
            For I As Integer = 0 To Values.Length - 1
                ' Each ULong is written in plain decimal digits, so ULong.MaxValue comes out as
                ' its full 20-digit number.
                StringList.Add(Values(I).ToString)
            Next
            Return String.Join(分割符, StringList.ToArray)
        End Function
        '把char数组转换为数组元素的格式字符串
        Public Shared Function 数组转字串(ByVal Values As Char(), 分割符 As String) As String
            Dim StringList As List(Of String)
            If Values Is Nothing Then
                Throw New Exception("数组为空")
            End If
            StringList = New List(Of String)
            For I As Integer = 0 To Values.Length - 1
                ' Each Char becomes a one-character string, so {"a"c, "b"c} with "-" gives "a-b".
                StringList.Add(Values(I).ToString)
            Next
            Return String.Join(分割符, StringList.ToArray)
        End Function
        '把字符串数组转换为数组元素的格式字符串
        Public Shared Function 数组转字串(ByVal Values As String(), 分割符 As String) As String
            Dim StringList As List(Of String)
            If Values Is Nothing Then
                Throw New Exception("数组为空")
            End If
            StringList = New List(Of String)
            For I As Integer = 0 To Values.Length - 1
                ' String.Join writes null elements as empty text between separators.
                StringList.Add(Values(I))
            Next
            ' For {"x", Nothing, "y"} with ";" the result is "x;;y".
            Return String.Join(分割符, StringList.ToArray)
        End Function

        '使用VB内置函数LcMapString的简体转繁体
        Public Shared Function 简体转繁体(ByVal 简体中文 As String) As String
            ' Any StrConv failure returns the input unchanged, so the caller cannot tell a failed
            ' conversion from text that needed none.
            Try
                简体转繁体 = StrConv(简体中文, VbStrConv.TraditionalChinese, 0)
            Catch ex As Exception
                简体转繁体 = 简体中文
            End Try

        End Function

        ''' <summary>
        ''' 使用VB内置函数LcMapString的繁体转简体
        ''' </summary>
        Public Shared Function 繁体转简体(ByVal 繁体中文 As String) As String

            ' StrConv converts the whole string in one call rather than character by character
            ' through this class.
            Try
                繁体转简体 = StrConv(繁体中文, VbStrConv.SimplifiedChinese, 0)
            Catch ex As Exception
                繁体转简体 = 繁体中文
            End Try
        End Function

        ''' <summary>
        ''' 使用VB内置函数LcMapString的半角转全角
        ''' </summary>
        Public Shared Function 半角转全角(ByVal 原文 As String) As String

            ' Wide maps half-width Latin letters, digits and symbols to their full-width forms, so
            ' "A1" becomes "Ａ１".
            Try
                半角转全角 = StrConv(原文, VbStrConv.Wide, 0)
            Catch ex As Exception
                半角转全角 = 原文
            End Try

        End Function

        ''' <summary>
        ''' 使用VB内置函数LcMapString的全角转半角
        ''' </summary>
        Public Shared Function 全角转半角(ByVal 原文 As String) As String

            ' Narrow maps full-width forms back to half-width, so "Ａ１" becomes "A1".
            Try
                全角转半角 = StrConv(原文, VbStrConv.Narrow, 0)
            Catch ex As Exception
                全角转半角 = 原文
            End Try

        End Function

        ''' <summary>
        ''' 使用VB内置函数LcMapString的大写转小写
        ''' </summary>
        Public Shared Function 大写转小写(ByVal 原文 As String) As String

            ' Characters without case, such as Chinese text and digits, pass through unchanged.
            Try
                大写转小写 = StrConv(原文, VbStrConv.Lowercase, 0)
            Catch ex As Exception
                大写转小写 = 原文
            End Try

        End Function

        ''' <summary>
        ''' 使用VB内置函数LcMapString的小写转大写
        ''' </summary>
        Public Shared Function 小写转大写(ByVal 原文 As String) As String
            ' "abc 中文" becomes "ABC 中文", because only cased letters change.
            Try
                小写转大写 = StrConv(原文, VbStrConv.Uppercase, 0)
            Catch ex As Exception
                小写转大写 = 原文
            End Try

        End Function

        ''' <summary>
        ''' 使用VB内置函数LcMapString的把每个英文单词首个字母转成大写
        ''' </summary>
        Public Shared Function 首字母大写(ByVal 原文 As String) As String

            ' ProperCase capitalizes the first letter of each word and lowercases the rest, so
            ' "hELLO world" becomes "Hello World".
            Try
                首字母大写 = StrConv(原文, VbStrConv.ProperCase, 0)
            Catch ex As Exception
                首字母大写 = 原文
            End Try

        End Function

        ''' <summary>
        ''' 公历日期转换为农历字符串
        ''' </summary>
        <Obsolete("此函数目前国际上没有统一的标准算法，计算结果可能不准确")>
        Public Shared Function 公历转农历(公历 As Date) As String
            ' Dates the calendar cannot convert throw here and return the 公历转英文时间 text instead.
            Try
                ' A new calendar is created on each call, and its Get methods throw for dates
                ' outside the range they support.
                Dim ChineseLunisolarCalendar As New ChineseLunisolarCalendar
                ' GetLeapMonth returns 0 when the year has no leap month; otherwise it returns the
                ' month number that the leap month takes, and GetMonth then counts months 1 to 13.
                Dim Year, Month, Day, 闰月 As Integer
                Year = ChineseLunisolarCalendar.GetYear(公历)
                Month = ChineseLunisolarCalendar.GetMonth(公历)
                ' With 闰月 = 5, Month 5 is the leap month and gets the 闰 prefix and index 4, and
                ' Month 6 also uses index 5; with no leap month, Month 3 uses index 3, so the
                ' index stays within 0 to 12. Day runs from 1 to 30 and is split into Day \ 10 (0
                ' to 3) and Day Mod 10, so day 25 gives indices 2 and 5.
                Day = ChineseLunisolarCalendar.GetDayOfMonth(公历)
                闰月 = ChineseLunisolarCalendar.GetLeapMonth(Year)
                ' Each pick indexes by (Year - 4); for Year 2024 that is 2020, so Mod 10 gives 0
                ' and Mod 12 gives 4. The Mod 12 pick is passed twice, so it fills both {1} and
                ' {2}.
                Return String.Format("干支{0}{1}年{2}年{3}{4}{5}{6}",
                    "0123456789".Chars((Year - 4) Mod 10),
                    "0123456789AB".Chars((Year - 4) Mod 12),
                    "0123456789AB".Chars((Year - 4) Mod 12),
                    If(Month = 闰月, "闰", ""),
                    "0123456789ABC".Chars(If(闰月 > 0 AndAlso 闰月 <= Month, Month - 1, Month)),
                    "0123".Chars(Day \ 10),
                    "0123456789".Chars(Day Mod 10))
            Catch ex As Exception
                公历转农历 = 公历转英文时间(公历)
            End Try

        End Function

    End Class

    Partial Public Class 金额转换

    End Class

End Class
End Namespace
