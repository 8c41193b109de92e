Namespace ZENRILIN.通讯
    Partial Public Class ModBus从机

        ''' <summary>
        ''' 从机的一个寄存器: 地址、名称和读取时取得数据的采集源
        ''' </summary>
        Public Class Modbus寄存器
            ''' <summary>
            ''' 名称 and 采集源 stay Nothing unless a constructor that takes them is used.
            ''' </summary>
            Public 地址 As UInteger
            Public 名称 As String
            Public 采集源 As Func(Of Byte())

            ''' <summary>
            ''' Every other constructor chains here, so 地址 is set first and 名称 and 采集源 are filled in
            ''' afterwards.
            ''' </summary>
            Public Sub New(地址 As UInteger)
                Me.地址 = 地址
            End Sub

            Public Sub New(地址 As UInteger, 名称 As String)
                Me.New(地址)
                Me.名称 = 名称
            End Sub

            Public Sub New(地址 As UInteger, 采集源 As Func(Of Byte()))
                Me.New(地址)
                Me.采集源 = 采集源
            End Sub

            ''' <summary>
            ''' Chains through the (地址, 名称) constructor, which chains to (地址), and then sets the
            ''' source.
            ''' </summary>
            Public Sub New(地址 As UInteger, 名称 As String, 采集源 As Func(Of Byte()))
                Me.New(地址, 名称)
                Me.采集源 = 采集源
            End Sub
        End Class

    End Class
End Namespace
