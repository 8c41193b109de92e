' Closure and lambda-cache classes of the graphics classes and of 反射.Json序列化 that the files
' name but lack (README "ZENRILIN: hidden strings and proxy sites").
Imports System.Text

Namespace ZENRILIN
    Partial Friend Class CT图形图像
        Partial Public Class 彩色文字图像

            ''' <summary>The text piece being drawn (CT图形图像.彩色文字图像.绘制.vb); a block matches when the piece's tag names it.</summary>
            Friend NotInheritable Class RenderState
                Public Block As StringItem
                Public Sub New(other As RenderState)
                    If other IsNot Nothing Then Block = other.Block
                End Sub
                Friend Function MatchesBlock(b As 文本块) As Boolean
                    Return Block.Key.Contains(b.名称)
                End Function
            End Class

            ''' <summary>The channel values of a block colour (CT图形图像.彩色文字图像.分段和块样式.vb).</summary>
            Friend NotInheritable Class ColorParts
                Public _values As List(Of Integer)
                Friend Sub AddValue(s As String)
                    _values.Add(CInt(s.Trim()))
                End Sub
            End Class

            ''' <summary>
            ''' The check run over each channel value: a value outside 0 to 255 makes Color.FromArgb
            ''' throw, so the caller's Catch gives Color.Empty.
            ''' </summary>
            Friend NotInheritable Class ChannelValue
                Public Shared ReadOnly Instance As New ChannelValue
                Friend Sub ClampChannel(v As Integer)
                End Sub
            End Class
        End Class
    End Class

    Partial Public Class 反射
        Partial Public Class Json序列化

            ''' <summary>
            ''' The table being rebuilt by Datatable反序列化; OnCell adds one row from its text, the
            ''' cells split at "," with quotes and brackets trimmed and, when asked, Base64 decoded.
            ''' </summary>
            Friend NotInheritable Class ParseState
                Public DecodeBase64 As Boolean
                Public Table As DataTable
                Public Quote As Char
                Public Sub New(other As ParseState)
                    If other IsNot Nothing Then DecodeBase64 = other.DecodeBase64 : Table = other.Table : Quote = other.Quote
                End Sub
                Friend Sub OnCell(row As String)
                    Dim cells As Object() = row.Trim("["c, "]"c, "{"c, "}"c).Split(","c).Select(
                        Function(c) CObj(Decode(c.Trim(Quote, "["c, "]"c)))).ToArray()
                    Table.Rows.Add(cells)
                End Sub
                Private Function Decode(cell As String) As String
                    If Not DecodeBase64 Then Return cell
                    Return Encoding.UTF8.GetString(Convert.FromBase64String(cell.Replace("-", "+").Replace("_", "/")))
                End Function
            End Class
        End Class
    End Class
End Namespace
