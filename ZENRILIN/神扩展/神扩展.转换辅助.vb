Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展

    ''' <summary>
    ''' Members of 神扩展 called by 解析转换 (Bytes解析包, 字符与拼音), 反射.序列化
    ''' (files 解析转换.Bytes解析器.vb, 解析转换.Bytes解析包.vb, 反射.序列化.vb) and 数值编辑Frm (数值编辑Frm.vb) and written nowhere else.
    ''' </summary>
    Partial Public Module 神扩展

        ''' <summary>每个字节按 格式 写成文本后连接，如 {&amp;H1, &amp;HAB} 得 "01AB"</summary>
        <Extension> Public Function 到文本(字节 As Byte(), Optional 格式 As String = "X2") As String
            If 字节 Is Nothing Then Return ""
            Return String.Concat(字节.Select(Function(b) b.ToString(格式)))
        End Function

        ''' <summary>从 起始位 起复制 长度 个元素；超出末尾的部分不复制</summary>
        <Extension> Public Function 复制数组(Of T)(源 As T(), 起始位 As Integer, 长度 As Integer) As List(Of T)
            Return 源.Skip(起始位).Take(长度).ToList()
        End Function

        ''' <summary>字节数组的一个新副本</summary>
        <Extension> Public Function 获取Byte数组(字节 As Byte()) As Byte()
            Return CType(字节.Clone(), Byte())
        End Function

        ''' <summary>全角字母、数字、符号和全角空格转为半角，其余字符不变</summary>
        <Extension> Public Function 简化半角(S As String) As String
            If S Is Nothing Then Return ""
            Return New String(S.Select(Function(c) If(c = ChrW(&H3000), " "c, If(c >= ChrW(&HFF01) AndAlso c <= ChrW(&HFF5E), ChrW(AscW(c) - &HFEE0), c))).ToArray())
        End Function

        ''' <summary>异常及其内部异常的消息，以换行分隔</summary>
        <Extension> Public Function 获取报错(ex As Exception) As String
            Dim 消息 As New List(Of String)
            While ex IsNot Nothing
                消息.Add(ex.Message)
                ex = ex.InnerException
            End While
            Return String.Join(vbCrLf, 消息)
        End Function

        ''' <summary>各部分的文本以 ", " 连接，Nothing 写作空文本</summary>
        Public Function 消息拼接(ParamArray 部分 As Object()) As String
            Return String.Join(", ", 部分.Select(Function(x) If(x Is Nothing, "", x.ToString())))
        End Function

        ''' <summary>对话框的按钮：确定按钮 响应 Enter，取消按钮 响应 Esc，关闭按钮 (可为 Nothing) 点击时以 Cancel 关闭窗体</summary>
        <Extension> Public Sub 设置对话按钮(F As Form, 确定按钮 As IButtonControl, 取消按钮 As IButtonControl, 关闭按钮 As Control)
            F.AcceptButton = 确定按钮
            F.CancelButton = 取消按钮
            If 关闭按钮 IsNot Nothing Then
                AddHandler 关闭按钮.Click, Sub()
                                           F.DialogResult = DialogResult.Cancel
                                           F.Close()
                                       End Sub
            End If
        End Sub

    End Module

End Namespace
