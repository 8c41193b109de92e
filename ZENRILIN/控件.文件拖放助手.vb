' Lets a control accept dragged files, keeping only the paths whose extension matches an entry in
' the helper's 文件 list. DragEnter filters the paths into _droppedFiles, records the sending
' control and sets the drag effect. DragDrop then raises 拖入文件 with those paths, and DragLeave
' clears both fields, so the three handlers share that state and depend on running in that order.
' The file also declares a type converter that shows objects as an empty string, and a four-sided
' margin class whose setters call a delegate list that is updated atomically.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace ZENRILIN
Partial Public Class 控件

#Region "控件"

    ''' <summary>
    ''' 表示控制台应用程序的信号类型
    ''' </summary>
    Private Enum CtrlTypes
        ''' <summary>
        ''' Ctrl+C 信号
        ''' </summary>
        CTRL_C_EVENT = 0
        ''' <summary>
        ''' Ctrl+Break 信号
        ''' </summary>
        CTRL_BREAK_EVENT = 1
        ''' <summary>
        ''' 当用户关闭控制台窗口时发生
        ''' </summary>
        CTRL_CLOSE_EVENT = 2
        ''' <summary>
        ''' 用户注销时发生
        ''' </summary>
        CTRL_LOGOFF_EVENT = 5
        ''' <summary>
        ''' 系统关机时发生
        ''' </summary>
        CTRL_SHUTDOWN_EVENT = 6
    End Enum

    Private Structure RECT
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure

    Public Enum 拖放文件类型
        文件FileDrop = 0
        纯文本Text = 1
        富文本Rtf = 2
        网页Html = 3
        图元Emf = 4
        图像Bitmap = 5
        音频Wave = 6
        序列化对象Object = 7
    End Enum

    Public Enum 拖放样式
        移动 = 0
        复制 = 1
        链接 = 2
    End Enum

    Public Enum 模式
        OK = 0
        YES_NO = 1
        OK_CANCEL = 2
    End Enum

    Partial Public Class 文件拖放助手

        Public Event 拖入文件 As 拖入文件EventHandler
        ''' <summary>
        ''' Paths accepted by the latest DragEnter: filled by CheckDraggedFiles, read by
        ''' RaiseFileDrop, and cleared by ResetState and at the start of every DragEnter.
        ''' </summary>
        Private _droppedFiles As List(Of String)
        ''' <summary>
        ''' Set only when the dragged data carries file paths; a value of Nothing stops
        ''' RaiseFileDrop from raising the event.
        ''' </summary>
        Private _targetControl As Control

        '接收拖放的控件
        Public Sub New(ByVal 控件 As Control)
            ' The list is created before the handlers are attached, so no handler ever sees it as
            ' Nothing.
            _droppedFiles = New List(Of String)
            控件.AllowDrop = True
            AddHandler 控件.DragEnter, AddressOf CheckDraggedFiles
            AddHandler 控件.DragDrop, AddressOf RaiseFileDrop
            AddHandler 控件.DragLeave, AddressOf ResetState
        End Sub

        '检查拖入的文件，将符合类型的文件路径添加到集合中
        Private Sub CheckDraggedFiles(ByVal b As Object, ByVal e As DragEventArgs)
            ' Any exception while reading the data or the list is swallowed, so the drag continues
            ' with whatever Effect was last assigned.
            Try
                ' Clearing first drops paths left over from an earlier drag that ended without
                ' DragLeave.
                _droppedFiles.Clear()
                If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                    _targetControl = CType(b, Control)
                    Dim 全部类型 As Boolean = False
                    ' Each 文件 entry is lower-cased and written back only when it changed. If any
                    ' entry contains the marker name, 全部类型 is set and the extension filter is
                    ' skipped.
                    For i As Integer = 0 To Me.文件.Count - 1
                        Dim 类型 As String = Me.文件(i)
                        类型 = 类型.ToLower
                        If Not 类型.StartsWith("") Then
                            类型 = "" & 类型
                        End If
                        If Me.文件(i) <> 类型 Then
                            Me.文件(i) = 类型
                        End If
                        If 类型.Contains("61_开始.bat") Then
                            全部类型 = True
                        End If
                    Next
                    ' GetData returns Object, so the loop enumerates it late-bound as the array of
                    ' dropped path strings.
                    For Each FileName As String In e.Data.GetData(DataFormats.FileDrop)
                        If 全部类型 Then
                            _droppedFiles.Add(FileName)
                        ElseIf FileName.Contains("") Then
                            ' The extension is taken from the last match to the end and
                            ' lower-cased, which makes it comparable with the lower-cased entries.
                            Dim 扩展名 As String = FileName.Substring(FileName.LastIndexOf("")).ToLower
                            Dim 匹配 As Boolean = False
                            ' The match is an exact string comparison, and the first equal entry
                            ' ends the search.
                            For Each 类型 As String In Me.文件
                                If 扩展名 = 类型 Then
                                    匹配 = True
                                    Exit For
                                End If
                            Next
                            If 匹配 Then
                                _droppedFiles.Add(FileName)
                            End If
                        End If
                    Next
                    ' If two files are dragged and neither matches, the count is 0 and the effect
                    ' is None, so the cursor refuses the drop and DragDrop is not raised.
                    e.Effect = If(_droppedFiles.Count = 0, DragDropEffects.None, DragDropEffects.Copy)
                Else
                    e.Effect = DragDropEffects.None
                End If
            Catch ex As Exception
            End Try
        End Sub

        '将文件路径交给拖入文件事件
        Private Sub RaiseFileDrop(ByVal b As Object, ByVal e As DragEventArgs)
            If _droppedFiles.Count = 0 Then Exit Sub
            If _targetControl IsNot Nothing Then
                ' ToArray hands subscribers their own array, so a later Clear does not empty what
                ' they received.
                RaiseEvent 拖入文件(_targetControl, _droppedFiles.ToArray)
            End If
        End Sub

        '清空所有
        Private Sub ResetState(ByVal b As Object, ByVal e As EventArgs)
            ' DragLeave fires when the pointer exits without dropping, which resets both fields
            ' for the next drag.
            _droppedFiles.Clear()
            _targetControl = Nothing
        End Sub
    End Class
#End Region

End Class

''' <summary>
''' Shows the value as an empty string in a property grid while keeping the expandable child
''' properties.
''' </summary>
Friend Class DirectDesigner
    Inherits ExpandableObjectConverter

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        If destinationType Is GetType(String) Then
            Return ""
        Else
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End If
    End Function

End Class

''' <summary>
''' 表示内部边距
''' </summary>
Friend Class 内部边距

    Friend Delegate Sub UpdateEventHandler()

    ''' <summary>
    ''' Invoked with no arguments after any of the four sides is set.
    ''' </summary>
    Private _updateHandler As UpdateEventHandler
    ''' <summary>
    ''' The sides are stored boxed as Object, and each getter converts back with CInt.
    ''' </summary>
    Private i左边 As Object
    Private c上边 As Object
    Private h右边 As Object
    Private g下边 As Object

    ''' <summary>
    ''' Lock-free add: combine with a snapshot and publish with CompareExchange only if the field
    ''' still holds that snapshot, otherwise retry with the newer value.
    ''' </summary>
    Friend Sub AddUpdateHandler(ByVal handler As UpdateEventHandler)
        Dim current As UpdateEventHandler = _updateHandler
        Dim original As UpdateEventHandler
        Do
            original = current
            Dim combined As UpdateEventHandler = CType([Delegate].Combine(original, handler), UpdateEventHandler)
            current = System.Threading.Interlocked.CompareExchange(_updateHandler, combined, original)
        Loop While current IsNot original
    End Sub

    Friend Sub RemoveUpdateHandler(ByVal handler As UpdateEventHandler)
        Dim current As UpdateEventHandler = _updateHandler
        Dim original As UpdateEventHandler
        Do
            original = current
            ' Removing a handler that is not in the list leaves it unchanged.
            Dim remaining As UpdateEventHandler = CType([Delegate].Remove(original, handler), UpdateEventHandler)
            current = System.Threading.Interlocked.CompareExchange(_updateHandler, remaining, original)
        Loop While current IsNot original
    End Sub

    ''' <summary>
    ''' The sides stay Nothing, which CInt turns into 0 in every getter.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Assigning the fields directly means construction never invokes the update handler.
    ''' </summary>
    Public Sub New(ByVal 左 As Integer, ByVal 上 As Integer, ByVal 右 As Integer, ByVal 下 As Integer)
        i左边 = 左
        c上边 = 上
        h右边 = 右
        g下边 = 下
    End Sub

    Public Property Top As Integer
    Get
        Return CInt(c上边)
    End Get

    Set(ByVal value As Integer)
        c上边 = value
        ' Copying to a local means a concurrent removal between the check and the call cannot
        ' leave Nothing to invoke.
        Dim handler As UpdateEventHandler = _updateHandler
        If handler IsNot Nothing Then
            handler.Invoke()
        End If
    End Set
    End Property

    Public Property Left As Integer
    Get
        Return CInt(i左边)
    End Get

    Set(ByVal value As Integer)
        i左边 = value
        Dim handler As UpdateEventHandler = _updateHandler
        If handler IsNot Nothing Then
            handler.Invoke()
        End If
    End Set
    End Property

    Public Property Bottom As Integer
    Get
        Return CInt(g下边)
    End Get

    Set(ByVal value As Integer)
        g下边 = value
        Dim handler As UpdateEventHandler = _updateHandler
        If handler IsNot Nothing Then
            handler.Invoke()
        End If
    End Set
    End Property

    Public Property Right As Integer
    Get
        Return CInt(h右边)
    End Get

    Set(ByVal value As Integer)
        h右边 = value
        Dim handler As UpdateEventHandler = _updateHandler
        If handler IsNot Nothing Then
            handler.Invoke()
        End If
    End Set
    End Property

End Class

End Namespace
