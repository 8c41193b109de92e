Imports System
Imports System.Data.OleDb
Imports System.Globalization
Namespace TY
''' <summary>
''' Date and time helpers built on the Visual Basic runtime's DateAdd, DateDiff, CDate and Now, with
''' conversions between dates and text that follow the current culture. 获取网络时间 reads the Date header
''' of a web response and moves it eight hours ahead, and 显示农历 turns a Gregorian date into lunar
''' year, month and day names through ChineseLunisolarCalendar. 添加时间 passes its result through
''' 时间转换去除星期, and 计算2个时间间隔 passes its inputs through it, so weekday text is removed. 计算运行时间 keeps a
''' single start time, so 计时开始 must run before 计时结束.
''' </summary>
Public Module TYSJSF时间算法
    Public Function 获取网络时间() As String
        Dim Ex时间 As String
        Dim sURLList(2) As String
        Ex时间 = ""

        '如果获取到年份小于10 则取下一个地址
        Dim xmlHttp As Object
        ' The late-bound COM HTTP objects are tried in turn, each one only when the one before did
        ' not give an object reference; if none does, the result is "".
        xmlHttp = CreateObject("Msxml2.ServerXMLHTTP")
        If Not IsReference(xmlHttp) Then
            xmlHttp = CreateObject("Msxml2.XMLHTTP")
            If Not IsReference(xmlHttp) Then
                xmlHttp = CreateObject("Microsoft.XMLHTTP")
                If Not IsReference(xmlHttp) Then
                    xmlHttp = CreateObject("WinHttp.WinHttpRequest.5.1")
                    If Not IsReference(xmlHttp) Then Return ""
                End If
            End If
        End If
        sURLList(0) = "http://www.baidu.com"
        sURLList(1) = "http://www.qq.com"
        sURLList(2) = "http://www.163.com"

        For N = 0 To 2
            ' False makes the request synchronous, so Send blocks until the response arrives. No
            ' error is caught, so a failed request raises out of the function instead of moving to
            ' the next address.
            xmlHttp.Open("Get", sURLList(N), False)
            xmlHttp.Send

            ' Mid takes 21 characters from position 5 of a header shaped like "Www, DD Mon YYYY
            ' HH:MM:SS GMT", which drops the weekday and the zone. Adding 8 hours turns GMT into
            ' UTC+8, so 08:49:37 becomes 16:49:37.
            Ex时间 = DateAdd("h", 8, CDate(Mid(xmlHttp.getResponseHeader("Date"), 5, 21))) '取返回时间
            ' The Date is turned into text when it is assigned, and only text longer than 10
            ' characters ends the loop early.
            If Len(Ex时间) > 10 Then Exit For
        Next
        Return Ex时间.ToString()
    End Function

    ''' <summary>
    '''   取农历日期
    ''' </summary>
    ''' <param name="年"></param>
    ''' <param name="月"></param>
    ''' <param name="日"></param>
    ''' <returns></returns>
    Public Function 显示农历(ByVal 年 As Integer, ByVal 月 As Integer, ByVal 日 As Integer) As String
        ' An impossible Gregorian date throws in the DateTime constructor, and a date outside this
        ' calendar's supported range throws ArgumentOutOfRangeException in the Get calls.
        Dim 农历 As New System.Globalization.ChineseLunisolarCalendar
        Dim d As New DateTime(年, 月, 日)
        '年:天干地支纪年法
        Dim yearLunar As String
        '生肖
        Dim animals As String
        '月份
        Dim monthLunar As String
        '日期
        Dim dayLunar As String
        Dim 农历年 As Integer = 农历.GetYear(d)
        Dim 农历月 As Integer = 农历.GetMonth(d)
        Dim 农历日 As Integer = 农历.GetDayOfMonth(d)
        ' 0 means the year has no leap month; otherwise it is the 1-based position of the leap
        ' month among the year's 13 months.
        Dim 闰月 As Integer = 农历.GetLeapMonth(农历年)

        '农历与公历之间存在月份对应问题，必须先判断闰月，然后调整闰月后面的月份
        '下面代码是调整月份(要仔细考虑一下　不然很容易出错)
        If 闰月 > 0 Then
            ' Worked case: if 闰月 is 3, positions 3 (the leap month) and 4 both drop by one to 2
            ' and 3, so the leap month is also named 二月 and the months after it get their usual
            ' names.
            If 闰月 = 农历月 Then
                农历月 -= 1
            ElseIf 农历月 > 闰月 Then
                农历月 -= 1
            End If
        End If

        yearLunar = ""
        animals = ""
        monthLunar = ""
        dayLunar = ""


        ' The year number is that of the Gregorian year in which the lunar year starts, so its
        ' last digit picks the stem: a year ending in 4 gives 甲.
        Select Case 农历年 Mod 10
            Case 6
                yearLunar = "丙"
            Case 7
                yearLunar = "丁"
            Case 8
                yearLunar = "戊"
            Case 9
                yearLunar = "己"
            Case 0
                yearLunar = "庚"
            Case 1
                yearLunar = "辛"
            Case 2
                yearLunar = "壬"
            Case 3
                yearLunar = "癸"
            Case 4
                yearLunar = "甲"
            Case 5
                yearLunar = "乙"
        End Select

        ' A year that is 4 mod 10 and 8 mod 12 reads 甲辰(龙)年.
        Select Case 农历年 Mod 12
            Case 0
                animals = "申(猴)年"
            Case 1
                animals = "酉(鸡)年"
            Case 2
                animals = "戌(狗)年"
            Case 3
                animals = "亥(猪)年"
            Case 4
                animals = "子(鼠)年"
            Case 5
                animals = "丑(牛)年"
            Case 6
                animals = "寅(虎)年"
            Case 7
                animals = "卯(兔)年"
            Case 8
                animals = "辰(龙)年"
            Case 9
                animals = "巳(蛇)年"
            Case 10
                animals = "午(马)年"
            Case 11
                animals = "未(羊)年"
        End Select

        Select Case 农历月
            Case 1
                monthLunar = "正月"
            Case 2
                monthLunar = "二月"
            Case 3
                monthLunar = "三月"
            Case 4
                monthLunar = "四月"
            Case 5
                monthLunar = "五月"
            Case 6
                monthLunar = "六月"
            Case 7
                monthLunar = "七月"
            Case 8
                monthLunar = "八月"
            Case 9
                monthLunar = "九月"
            Case 10
                monthLunar = "十月"
            Case 11
                monthLunar = "冬月"
            Case 12
                monthLunar = "腊月"
        End Select

        Select Case 农历日
            Case 1
                dayLunar = "初一"
            Case 2
                dayLunar = "初二"
            Case 3
                dayLunar = "初三"
            Case 4
                dayLunar = "初四"
            Case 5
                dayLunar = "初五"
            Case 6
                dayLunar = "初六"
            Case 7
                dayLunar = "初七"
            Case 8
                dayLunar = "初八"
            Case 9
                dayLunar = "初九"
            Case 10
                dayLunar = "初十"
            Case 11
                dayLunar = "十一"
            Case 12
                dayLunar = "十二"
            Case 13
                dayLunar = "十三"
            Case 14
                dayLunar = "十四"
            Case 15
                dayLunar = "十五"
            Case 16
                dayLunar = "十六"
            Case 17
                dayLunar = "十七"
            Case 18
                dayLunar = "十八"
            Case 19
                dayLunar = "十九"
            Case 20
                dayLunar = "二十"
            Case 21
                dayLunar = "二十一"
            Case 22
                dayLunar = "二十二"
            Case 23
                dayLunar = "二十三"
            Case 24
                dayLunar = "二十四"
            Case 25
                dayLunar = "二十五"
            Case 26
                dayLunar = "二十六"
            Case 27
                dayLunar = "二十七"
            Case 28
                dayLunar = "二十八"
            Case 29
                dayLunar = "二十九"
            Case 30
                dayLunar = "三十"
        End Select

        ' There are no separators, as in 甲辰(龙)年正月初一.
        Return yearLunar & animals & monthLunar & dayLunar
    End Function

    ''' <summary>
    ''' 取文本格式的时间
    ''' </summary>
    ''' <returns></returns>
    Public Function 返回文本型日期与时间() As String
        '使用函数 Now() 返回系统当前时间．
        '但这个时间带有星期．显示方法格式为：2009年7月23日 星期四 11:29:35.
        '如果希望去掉中间的星期，只保留主要的日期好时间那么可以使用下面这个代码．

        '判断是否带有“星期”，如果有则背选中去掉
        If InStrRev(Now, "星期") > 5 Then
            返回文本型日期与时间 = Mid(Now, 1, InStrRev(Now, "星期") - 1) & Mid(Now, InStrRev(Now, "星期") + 4)
        Else
            返回文本型日期与时间 = Now
        End If
    End Function


    ''' <summary>
    ''' 时间0:00:00 转换 2020/6/10
    ''' </summary>
    ''' <param name="时间"></param>
    ''' <returns></returns>
    Public Function 时间转换去除星期(时间) As String
        ' A "星期" found after position 5 is removed together with the two characters after it, the
        ' weekday and a space, so "<date> 星期四 11:29:35" becomes "<date> 11:29:35". InStrRev turns
        ' the argument into text, so Date values work too.
        If InStrRev(时间, "星期") > 5 Then
            时间转换去除星期 = Mid(时间, 1, InStrRev(时间, "星期") - 1) & Mid(时间, InStrRev(时间, "星期") + 4)
        Else
            时间转换去除星期 = 时间
        End If
    End Function

    ''' <summary>
    ''' 添加时间
    ''' </summary>
    ''' <param name="原始时间">原始时间 例如:2021/06/04 08:17:33</param>
    ''' <param name="添加类型">添加的类型 并且返回小写 例如:月、day </param>
    ''' <param name="添加数量">添加的数量 例如:8</param>
    ''' <returns>2021/06/12 08:17:33</returns>
    Public Function 添加时间(原始时间 As String, 添加类型 As String, 添加数量 As Integer) As String
        ' The interval goes straight to DateAdd, so it must be one of its codes, such as "d", "m"
        ' or "yyyy", and the original text must parse as a date.
        Return 时间转换去除星期(DateAdd(添加类型, 添加数量, 原始时间))
    End Function

    ''' <summary>
    ''' 计算2个时间的间隔
    ''' </summary>
    ''' <param name="开始时间">开始时间 例如:2021-06-04 08:17:33</param>
    ''' <param name="结束时间">结束时间 例如:2021-06-20 09:01:11</param>
    ''' <param name="计算部分">添加的类型 并且返回小写 例如:月、day、秒、second</param>
    ''' <returns>16</returns>
    Public Function 计算2个时间间隔(开始时间, 结束时间, 计算部分) As Long
        ' DateDiff counts boundaries crossed: from 08:17:33 on one day to 09:01:11 sixteen days
        ' later it gives 16 for "d" and 385 for "h". The result is negative when the end comes
        ' first.
        Return DateDiff(计算部分, 时间转换去除星期(开始时间), 时间转换去除星期(结束时间))
    End Function

    Public Class 计算运行时间
        ''' <summary>
        ''' Holds DateTime.MinValue until 计时开始 runs, so calling 计时结束 first measures from that
        ''' minimum.
        ''' </summary>
        Private Property 开始时间 As DateTime
        ''' <summary>
        ''' 计时开始
        ''' </summary>
        Public Sub 计时开始()
            开始时间 = Now
        End Sub

        ''' <summary>
        ''' 计时开始和计时结束两个命令之间的时间
        ''' </summary>
        Public Sub 计时结束()
            Dim 间隔时间 As TimeSpan
            间隔时间 = Now().Subtract(开始时间)

            调试输出(间隔时间.ToString())
        End Sub
    End Class
End Module
End Namespace
