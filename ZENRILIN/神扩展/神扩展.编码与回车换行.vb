' Extension helpers for calling a method by name through reflection, converting text to and from
' bytes in ASCII, UTF-8 and UTF-16, trimming CRLF pairs and tabs from strings, and capturing,
' converting and saving bitmaps. Saving first calls 创建文件夹路径 so the target folder exists before
' anything is written. Both conversion overloads save the image into memory and rebuild it with
' 转图像. No member keeps state, so the helpers can be called in any order.
Imports System.Drawing.Imaging
Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展

    Partial Public Module 神扩展

        ''' <summary>
        ''' Looks up the name ignoring case among public and non-public, instance and static
        ''' methods, then invokes it with 参数 as its only argument. Only a one-parameter method can
        ''' succeed, and an overloaded name makes GetMethod throw an ambiguity error. A null 目标对象
        ''' fails at GetType.
        ''' </summary>
        <Extension> Public Function 执行内部方法(ByVal 目标对象 As Object, ByVal 方法名 As String, ByVal 参数 As Object) As Object
            Dim t As Type = 目标对象.GetType
            Dim ff As Reflection.BindingFlags = Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.InvokeMethod
            Dim m As Reflection.MethodInfo = t.[GetMethod](方法名, ff)
            If m Is Nothing Then
                Throw New Exception("未发现方法 """ + 方法名)
            Else
                Return m.Invoke(目标对象, New Object() {参数})
            End If
        End Function

        Public Sub 重启应用程序()
            Application.Restart()
        End Sub

        <Extension> Public Function ASCII解码(ByVal Bts() As Byte) As String
            Return System.Text.Encoding.ASCII.GetString(Bts)
        End Function

        <Extension> Public Function UTF8解码(ByVal Bts() As Byte) As String
            Return System.Text.Encoding.UTF8.GetString(Bts)
        End Function

        <Extension> Public Function Unicode解码(ByVal Bts() As Byte) As String
            Return System.Text.Encoding.Unicode.GetString(Bts)
        End Function

        ''' <summary>
        ''' The ASCII encoder writes '?' for any character outside 0 to 127, so that text does not
        ''' survive a round trip through ASCII解码.
        ''' </summary>
        <Extension> Public Function ASCII编码(ByVal S As String) As Byte()
            Return System.Text.Encoding.ASCII.GetBytes(S)
        End Function

        <Extension> Public Function UTF8编码(ByVal S As String) As Byte()
            Return System.Text.Encoding.UTF8.GetBytes(S)
        End Function

        <Extension> Public Function Unicode编码(ByVal S As String) As Byte()
            Return System.Text.Encoding.Unicode.GetBytes(S)
        End Function

        <Extension> Public Function 移除回车换行(ByVal S As String) As String
            ' Only the two-character CRLF pair and tabs are removed, so a lone CR or LF stays; "a"
            ' & vbLf & "b" comes back unchanged.
            Return S.Replace(vbCrLf, "").Replace(vbTab, "")
        End Function

        <Extension> Public Function 移除结尾回车换行(ByVal S As String) As String
            Dim s2 As String = S
            ' Each pass removes one trailing CRLF (two characters) or one tab, so "x" & vbTab &
            ' vbCrLf becomes "x". A trailing lone LF stops the loop.
            While s2.EndsWith(vbTab) OrElse s2.EndsWith(vbCrLf)
                s2 = s2.Substring(0, s2.Length - If(s2.EndsWith(vbCrLf), vbCrLf.Length, 1))
            End While
            Return s2
        End Function

        <Extension> Public Function 移除头尾回车换行(ByVal S As String) As String
            Dim s2 As String = S
            While s2.EndsWith(vbTab) OrElse s2.EndsWith(vbCrLf)
                s2 = s2.Substring(0, s2.Length - If(s2.EndsWith(vbCrLf), vbCrLf.Length, 1))
            End While
            ' The leading side is trimmed only after the trailing side. A string made only of tabs
            ' and CRLFs is already empty by this point.
            While s2.StartsWith(vbTab) OrElse s2.StartsWith(vbCrLf)
                s2 = s2.Substring(If(s2.StartsWith(vbCrLf), vbCrLf.Length, 1))
            End While
            Return s2
        End Function

        <Extension> Public Function 移除头部回车换行(ByVal S As String) As String
            Dim s2 As String = S
            While s2.StartsWith(vbTab) OrElse s2.StartsWith(vbCrLf)
                s2 = s2.Substring(If(s2.StartsWith(vbCrLf), vbCrLf.Length, 1))
            End While
            Return s2
        End Function

        <Extension> Public Function 追加回车换行(ByVal S As String) As String
            Return S + vbCrLf
        End Function

        <Extension> Public Function 截图(ByVal Ct As Control) As Bitmap
            Return [Helper].BuildScreenshot(Ct)
        End Function

        <Extension> Public Sub 保存到文件(ByVal B As Bitmap, ByVal 保存路径 As String)
            ' The extension is the text after the last backslash and then after the last dot,
            ' lowercased. With no dot, 扩展名 is the whole file name and matches neither icon case.
            Dim 扩展名 As String = 保存路径.Trim.ToLower
            If 扩展名.Contains("\") Then
                扩展名 = 扩展名.Substring(扩展名.LastIndexOf("\") + 1)
            End If
            扩展名 = 扩展名.Substring(扩展名.LastIndexOf(".") + 1).ToLower
            创建文件夹路径(保存路径, True)
            ' The icon is sized to the larger of width and height, so 48x32 gives 48. It is built
            ' in memory and then written out. Every other format is chosen by 获取图像格式 from the full
            ' path.
            If 扩展名 = "ico" OrElse 扩展名 = "icon" Then
                Dim mm As New IO.MemoryStream
                Dim 尺寸 As Integer = B.Width
                If B.Height > B.Width Then
                    尺寸 = B.Height
                End If
                生成ICO图标(B, 尺寸).Save(mm)
                IO.File.WriteAllBytes(保存路径, mm.ToArray)
                mm.Dispose()
            Else
                B.Save(保存路径, 获取图像格式(保存路径))
            End If
        End Sub

        ''' <summary>
        ''' Re-encodes by saving in 格式 to memory and rebuilding a Bitmap from those bytes; Nothing
        ''' in gives Nothing out.
        ''' </summary>
        <Extension> Public Function 转换为(ByVal B As System.Drawing.Bitmap, ByVal 格式 As ImageFormat) As Bitmap
            If B IsNot Nothing Then
                Dim mm As New IO.MemoryStream
                B.Save(mm, 格式)
                Return 转图像(mm.ToArray)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Runs the same round trip for any Image, so callers holding an Image rather than a Bitmap
        ''' get the same result.
        ''' </summary>
        <Extension> Public Function 转换为(ByVal B As System.Drawing.Image, ByVal 格式 As ImageFormat) As Bitmap
            If B IsNot Nothing Then
                Dim mm As New IO.MemoryStream
                B.Save(mm, 格式)
                Return 转图像(mm.ToArray)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' With 路径含文件名 True, the text after the last backslash is dropped as a file name. With
        ''' False, a backslash is appended first so the whole path is kept. Doubled backslashes are
        ''' collapsed, so "C:\\a\\b.txt" gives the folder "C:\a". Any exception is caught and
        ''' ignored, so a failure raises nothing.
        ''' </summary>
        <Extension> Public Sub 创建文件夹路径(ByVal S As String, Optional ByVal 路径含文件名 As Boolean = True)
            Try
                Dim Pt As String = S
                If Not 路径含文件名 Then
                    Pt = Pt & "\"
                End If
                While Pt.Contains("\\")
                    Pt = Pt.Replace("\\", "\")
                End While
                ' A path without a backslash creates nothing.
                If Pt.Contains("\") Then
                    If Pt.Contains("\") Then
                        Pt = Pt.Substring(0, Pt.LastIndexOf("\"))
                    End If
                    If Not (IO.Directory.Exists(Pt)) Then
                        IO.Directory.CreateDirectory(Pt)
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

    End Module

End Namespace
