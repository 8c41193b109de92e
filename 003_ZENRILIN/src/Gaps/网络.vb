Namespace ZENRILIN.网络

    ''' <summary>
    ''' HTTP 请求的方法; 无 = 不认识的方法, 其他 = 没有方法
    ''' </summary>
    Public Enum 请求类型
        [GET]
        POST
        HEAD
        PUT
        DELETE
        OPTIONS
        TRACE
        CONNECT
        无
        其他
    End Enum

    Partial Public Class Socket传输_Udp
        ''' <summary>
        ''' UDP 客户端 (CalteVia 的 UDP 通道); 其成员尚无调用者
        ''' </summary>
        Public Class 客户端
        End Class
    End Class

End Namespace
