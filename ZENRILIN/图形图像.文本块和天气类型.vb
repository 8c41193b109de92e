' Defines a text block that notifies listeners when its visibility changes and exposes its display
' text as read-only. It also lists the weather types, taken from the keys of a shared bitmap
' cache.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports ZENRILIN.神扩展
Imports ZENRILIN.系统对话框
Imports ZENRILIN.网络接口.网络请求
Imports ZENRILIN.自定义控件

Namespace ZENRILIN
Partial Public Class 图形图像
#Region "彩色文字"

    ''' <summary>
    ''' 彩色文字
    ''' </summary>
    Public Partial Class 彩色文字图像

        ''' <summary>
        ''' 下划线
        ''' </summary>
        Public Enum _下划线
            ''' <summary>
            ''' 始终显示
            ''' </summary>
            始终显示
            ''' <summary>
            ''' 始终隐藏
            ''' </summary>
            始终隐藏
            ''' <summary>
            ''' 鼠标悬浮时显示
            ''' </summary>
            鼠标悬浮时显示
        End Enum

#Region "文本块"

        Public NotInheritable Class 文本块
            ''' <summary>
            ''' Carries the block itself, so a listener knows which block changed.
            ''' </summary>
            Friend Event Update(sender As 文本块)

            Dim _isVisible As Boolean = True
            Property 可见 As Boolean
                Set(value As Boolean)
                    ' Comparing first means assigning the current value again raises no Update.
                    If _isVisible <> value Then
                        _isVisible = value
                        RaiseEvent Update(Me)
                    End If
                End Set
                Get
                    Return _isVisible
                End Get
            End Property

            ''' <summary>
            ''' Code in the same assembly sets the text, while outside code can only read it through
            ''' 名称. It starts empty, not Nothing.
            ''' </summary>
            Friend DisplayText As String = ""
            ReadOnly Property 名称 As String
                Get
                    Return DisplayText
                End Get
            End Property

        End Class

#End Region

    End Class

#End Region

#Region "天气图"

    Public Partial Class 天气图
        Private Shared _bitmapCache As New Dictionary(Of String, Bitmap)
        ''' <summary>
        ''' Each read builds a new array from the cache's keys. An empty cache returns an empty
        ''' array.
        ''' </summary>
        Public Shared ReadOnly Property 支持的天气类型 As String()
            Get
                Dim list As New List(Of String)
                _bitmapCache.遍历(Sub(x) list.Add(x.Key))
                Return list.数组
            End Get
        End Property

    End Class

#End Region

End Class
End Namespace
