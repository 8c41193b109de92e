' Small general helpers: a wrapper over the kernel32 Beep API, a thread sleep, and a console debug
' writer that tags output with the caller's source file name and line number. The functions are
' independent and share no state.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Threading
Imports System.Security.Cryptography


Namespace TY
    Public Module TYZX杂项

#Region "杂项"
        ''' <summary>
        ''' 蜂鸣器函数,返回真表示成功,返回假表示失败,不常用 采用API Beep函数哔哔
        ''' </summary>
        ''' <param name="dwFreq">频率</param>
        ''' <param name="dwDuration">MS</param>
        ''' <returns>返回是否成功</returns>
        Public Declare Function Beep Lib "kernel32" (ByVal dwFreq As Integer, ByVal dwDuration As Integer) As Integer
        Public Function 蜂鸣器(ByVal 频率 As Integer, Optional ByVal 时长 As Integer = 500) As Boolean
            ' Beep returns zero on failure, so any nonzero result maps to True.
            If (Beep(频率, 时长) = 0) Then
                Return False
            Else
                Return True
            End If
        End Function


        ''' <summary>
        ''' 延时函数,从被调用后开始计时,达到设定值后返回+,粗略计时1000=1秒
        ''' </summary>
        Public Sub 延时(ByVal 毫秒 As Integer)
            ' Blocks the calling thread for the whole duration.
            Thread.Sleep(毫秒)
        End Sub

        ''' <summary>
        ''' 调试输出
        ''' </summary>
        ''' <param name="内容">输出的文本</param>
        Public Sub 调试输出(ByVal 内容 As Object)
            ' Passing True makes the trace capture file and line data, which exist only when
            ' symbol information is available; frame 1 is the method that called 调试输出.
            Dim 调用栈 As New StackTrace(True)
            Dim fi As System.IO.FileInfo = New System.IO.FileInfo(调用栈.GetFrame(1).GetFileName)

            System.Console.WriteLine("调试输出 " & fi.Name & " 第 " & 调用栈.GetFrame(1).GetFileLineNumber & " 行：" & 内容)
        End Sub

#End Region
    End Module
End Namespace
