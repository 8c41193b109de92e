Imports System.IO.Ports

Namespace ZENRILIN

    ''' <summary>
    ''' 串口配置窗口: edits a 串口通讯.配置信息 in the property grid Info; OK keeps the edit
    ''' (打开串口配置窗口, 神扩展/神扩展.对象合并与文本框.vb).
    ''' </summary>
    Public Class 串口配置窗口
        Inherits Form

        Public ReadOnly Info As New PropertyGrid With {.Dock = DockStyle.Fill}

        Public Sub New()
            Text = "串口配置"
            ClientSize = New Size(320, 360)
            StartPosition = FormStartPosition.CenterParent
            Dim 按钮栏 As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
            Dim 取消 As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel}
            Dim 确定 As New Button With {.Text = "确定", .DialogResult = DialogResult.OK}
            按钮栏.Controls.AddRange({取消, 确定})
            Controls.Add(Info)
            Controls.Add(按钮栏)
            AcceptButton = 确定
            CancelButton = 取消
        End Sub

    End Class

    Partial Public Module 公用函数

        ''' <summary>copies every public writable property and public field of 源 onto 目标</summary>
        Public Sub 按地址复制(源 As Object, 目标 As Object)
            For Each 属性 In 源.GetType().GetProperties()
                If 属性.CanRead AndAlso 属性.CanWrite AndAlso 属性.GetIndexParameters().Length = 0 Then 属性.SetValue(目标, 属性.GetValue(源))
            Next
            For Each 字段 In 源.GetType().GetFields()
                If Not 字段.IsInitOnly Then 字段.SetValue(目标, 字段.GetValue(源))
            Next
        End Sub

    End Module

    ''' <summary>软件: messages to the user</summary>
    Public Module 软件

        Public Sub 提示(消息 As String)
            MessageBox.Show(消息)
        End Sub

    End Module

End Namespace

Namespace ZENRILIN.神扩展
    Partial Public Module 神扩展

        ''' <summary>the settings of the port as a 串口通讯.配置信息</summary>
        <Runtime.CompilerServices.Extension>
        Public Function 串口(端口 As SerialPort) As 串口通讯.配置信息
            Return New 串口通讯.配置信息 With {.端口名 = 端口.PortName, .波特率 = 端口.BaudRate, .数据位 = 端口.DataBits, .校验位 = 端口.Parity,
                .停止位s = 端口.StopBits, .超时 = 端口.ReadTimeout, .编码s = 端口.Encoding, .RTS = 端口.RtsEnable, .DTR = 端口.DtrEnable}
        End Function

    End Module
End Namespace
