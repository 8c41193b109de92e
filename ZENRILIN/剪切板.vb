Namespace ZENRILIN

    ''' <summary>剪切板: the text on the clipboard (TextBox 输入限制, 神扩展/神扩展.文本框输入限定.vb)</summary>
    Public Module 剪切板

        ''' <summary>the clipboard text; "" when it holds none</summary>
        Public Property 文本 As String
            Get
                Return Clipboard.GetText()
            End Get
            Set(value As String)
                Clipboard.SetText(value)
            End Set
        End Property

    End Module

    ''' <summary>核心: where the 输出 extension writes (神扩展/神扩展.比较输出与枚举.vb)</summary>
    Public Module 核心

        ''' <summary>writes the text as one line to the console</summary>
        Public Sub 输出文字(文本 As String)
            Console.WriteLine(文本)
        End Sub

    End Module

End Namespace
