Imports ZENRILIN.CalteVia
Imports System.Web
Imports System.IO.Compression

Namespace ZENRILIN
Partial Public Class CalteVia
    Partial Public Class WebAPI
        Inherits Attribute
        ''' <summary>
        ''' A class marked without an identifier; BuildApiList also builds its entries this way.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class


    Partial Public Class 返回内容
        Friend _client As WebAPI客户端 = Nothing
        Friend _owner As CalteVia = Nothing
        Friend _text As String = ""
        Private _data2 As Object
        Private _contentType As 类型 = 类型.文本
        Private _clientFileName As String = ""
        ''' <summary>
        ''' Assigns through the properties so the file name limit applies here too.
        ''' </summary>
        ''' <summary>
        ''' An empty text reply; 获取返回内容 fills it from a response.
        ''' </summary>
        Sub New()
        End Sub
        ''' <summary>
        ''' An error reply: its text is the description of 错误编号.
        ''' </summary>
        Sub New(错误编号 As 错误代码, API名称 As String)
            _text = 错误信息内容(错误编号, API名称)
        End Sub
        Sub New(_数据 As Object, _客户端文件名 As String, _返回类型 As 类型)
            数据 = _数据
            客户端文件名 = _客户端文件名
            返回类型 = _返回类型
        End Sub
        Public Property 数据 As Object
            Get
                Return _data2
            End Get
            Set(value As Object)
                _data2 = value
            End Set
        End Property

        Public Property 返回类型 As 类型
            Get
                Return _contentType
            End Get
            Set(value As 类型)
                _contentType = value
            End Set
        End Property
        Public Property 客户端文件名 As String
            Get
                Return _clientFileName
            End Get
            Set(value As String)
                ' Null becomes empty so the length check below never runs on Nothing.
                If value = Nothing Then value = ""
                ' Names longer than 128 characters are cut, not rejected: a 200-character name
                ' keeps only its first 128.
                _clientFileName = If(value.Length > 128, value.Substring(0, 128), value)
            End Set
        End Property

    End Class

End Class
End Namespace
