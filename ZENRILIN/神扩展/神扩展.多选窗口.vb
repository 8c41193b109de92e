' Models a few shared UI helpers: a tree node for dictionary entries, per-column edit settings for
' list views, a selection dialog wrapper, and a three-state value. 多选窗口 owns one 多选窗口s instance
' for its whole life and forwards its properties, item lists and dialog calls to it. It re-raises
' that instance's 自定义搜索 event as its own. Callers construct it, set options including 使用自定义搜索,
' then call ShowDialog, which hands that flag to the inner selector before the dialog opens. 三态值
' keeps its state as an integer, orders values by that integer, and matches it against text
' through string operators.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports System.Management.Instrumentation
Imports System.Management

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' 为 字典 定义的一项节点
    ''' </summary>
    Public NotInheritable Class 字典项节点
        ''' <summary>
        ''' 是节点显示的文本
        ''' </summary>
        Public 值 As String
        ''' <summary>
        ''' 子节点
        ''' </summary>
        Public 子节点 As List(Of 字典项节点)
        ''' <summary>
        ''' 此节点在树中的完整路径
        ''' </summary>
        Public 完整分支 As String
        ''' <summary>
        ''' 此节点在树中的分支级别，从0计数
        ''' </summary>
        Public 分支级别 As Integer
        ''' <summary>
        ''' 初始化一个资源管理器节点的新实例
        ''' </summary>
        Public Sub New()
            子节点 = New List(Of 字典项节点)
            完整分支 = ""
            分支级别 = 0
        End Sub

        ''' <summary>
        ''' 初始化一个资源管理器节点的新实例
        ''' </summary>
        ''' <param name="Text">显示的文本</param>
        ''' <param name="FullPath">节点的完整路径</param>
        Public Sub New(Text As String, Optional FullPath As String = "")
            子节点 = New List(Of 字典项节点)
            值 = Text
            完整分支 = FullPath
            分支级别 = FullPath.Split("\").Length - 1
        End Sub

    End Class
    ''' <summary>
    ''' 为 列表视图 定义的一项列，提供一些扩展属性
    ''' </summary>
    Friend Class 列编辑
        ''' <summary>
        ''' 此列可编辑，默认为是<see langword="True"/>
        ''' </summary>
        Public IsEditable As Boolean = True ' 默认值
        ''' <summary>
        ''' 此列的值类型
        ''' </summary>
        Public ColumnType As Type
        ''' <summary>
        ''' 此列的默认值
        ''' </summary>
        Public DefaultValue
        ''' <summary>
        ''' 当编辑此列的值之后。在结束编辑时，触发该事件。
        ''' </summary>
        Public 值已改变 As Action(Of ListViewItem, ListViewItem.ListViewSubItem)

        ''' <summary>
        ''' 所匹配的字典项
        ''' </summary>
        Public OptionSource As DORVAZO.IniDictionary(Of Object)
    End Class

    ''' <summary>
    ''' 允许选择某一项的选择窗口
    ''' </summary>
    Public Class 多选窗口
        ''' <summary>
        ''' 具体实现类
        ''' </summary>
        Private _innerSelector As New 多选窗口s()

        ''' <summary>
        ''' Only read inside ShowDialog, which passes it to the inner selector's SetSuppressEvents
        ''' just before showing, so a change made while a dialog is already open waits for the next
        ''' ShowDialog call.
        ''' </summary>
        Public Property 使用自定义搜索 As Boolean

        ''' <summary>
        ''' Carries the inner selector's three arguments unchanged; the two lists are the same
        ''' objects the inner selector passed, so changes a handler makes to them are visible to it.
        ''' </summary>
        Public Event 自定义搜索(文本 As String, 显示项列表 As List(Of String), 搜索项列表 As List(Of String))

        ''' <summary>
        ''' 初始化“多选窗口”类的实例
        ''' </summary>
        Public Sub New()
            允许调整大小 = False
            ' Every constructor subscribes exactly once; this subscription is the only path by
            ' which the wrapper's 自定义搜索 event ever fires.
            AddHandler _innerSelector.自定义搜索, AddressOf ForwardCustomSearch
        End Sub

        ''' <summary>
        ''' A pure relay: no filtering, and no check of 使用自定义搜索 here.
        ''' </summary>
        Private Sub ForwardCustomSearch(文本 As String, 显示项列表 As List(Of String), 搜索项列表 As List(Of String))
            RaiseEvent 自定义搜索(文本, 显示项列表, 搜索项列表)
        End Sub

        ''' <summary>
        ''' （自定义窗口标题）初始化“多选窗口”类的实例
        ''' </summary>
        ''' <param name="标题">窗口要显示的标题，例如：“选择学生”。</param>
        Public Sub New(标题 As String)
            允许调整大小 = False
            ' The title goes straight into the inner selector's field, so it is in place before
            ' any ShowDialog call.
            _innerSelector._selectedText = 标题
            AddHandler _innerSelector.自定义搜索, AddressOf ForwardCustomSearch
        End Sub

        ''' <summary>
        ''' （自定义窗口标题和搜索框标题）初始化“多选窗口”类的实例
        ''' </summary>
        ''' <param name="标题">窗口要显示的标题，例如：“选择学生”。</param>
        ''' <param name="搜索标题">搜索框的默认文字，例如：“输入学生姓名”。</param>
        Public Sub New(标题 As String, 搜索标题 As String)
            允许调整大小 = False
            _innerSelector._selectedText = 标题
            ' The search-box caption is stored the same way, directly on the inner selector.
            _innerSelector._previousText = 搜索标题
            AddHandler _innerSelector.自定义搜索, AddressOf ForwardCustomSearch
        End Sub

        ''' <summary>
        ''' 获取一个 List(Of  [String] )，表示可供选择的项的列表
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property 选项列表 As List(Of String)
            Get
                ' Nothing is cached in this wrapper; each read asks the inner selector again.
                Return _innerSelector.GetAvailableItems()
            End Get
        End Property

        ''' <summary>
        ''' 获取一个 List(Of  [String] )，表示已经被选中的项
        ''' </summary>
        Public ReadOnly Property 已选择项列表 As List(Of String)
            Get
                ' After ShowDialog returns, this is where callers read the result; it is also
                ' fetched fresh on every read.
                Return _innerSelector.GetSelectedItems()
            End Get
        End Property

        ''' <summary>
        ''' 获取或设置一个值，表示列表中是否处于单选状态
        ''' </summary>
        Public Property 单选模式 As Boolean
            Get
                ' Getter and setter both go straight to the inner selector's multi-select methods,
                ' so this class keeps no copy of the setting.
                Return _innerSelector.GetMultiSelectEnabled()
            End Get
            Set(ByVal value As Boolean)
                _innerSelector.SetMultiSelectEnabled(value)
            End Set
        End Property

        ''' <summary>
        ''' 获取或设置一个值，表示窗口是否可以调整大小
        ''' </summary>
        Public Property 允许调整大小 As Boolean
            Get
                Return _innerSelector.允许调整大小
            End Get
            Set(ByVal value As Boolean)
                ' Each constructor sets False through this setter, so a new dialog is fixed-size
                ' until a caller sets True.
                _innerSelector.允许调整大小 = value
            End Set
        End Property

        ''' <summary>
        ''' 以模式窗口显示对话框（强制用户必须在关闭此窗口之前，做出选择）
        ''' </summary>
        ''' <returns>返回一个<see cref="DialogResult"/>，指示对话框返回的结果</returns>
        Public Function ShowDialog() As DialogResult
            ' Pushing the flag here, at show time, keeps the inner selector in step with whatever
            ' 使用自定义搜索 holds at that moment.
            _innerSelector.SetSuppressEvents(使用自定义搜索)
            Return _innerSelector.ShowDialog()
        End Function

        ''' <summary>
        ''' 指定在某一窗体前以模态方式显示此对话框
        ''' </summary>
        ''' <param name="Owner">任何实现 IWin32Window 的对象，这些对象表示将拥有此模式对话框的顶级窗口。</param>
        ''' <returns>返回一个<see cref="DialogResult"/>，指示对话框返回的结果</returns>
        Public Function ShowDialog(Owner As IWin32Window) As DialogResult
            ' Same sequence as the parameterless overload, with the dialog owned by the given
            ' window.
            _innerSelector.SetSuppressEvents(使用自定义搜索)
            Return _innerSelector.ShowDialog(Owner)
        End Function
    End Class

    ''' <summary>
    ''' 支持三态的布尔值
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)>
    Partial Public Structure 三态值
        Implements IComparable, IComparable(Of 三态值), IEquatable(Of 三态值)

        ''' <summary>
        ''' Operator = matches 1, 2 and 3 against "未确定", "否" and "是"; a default-constructed value
        ''' holds 0, which falls to Case Else in both operators.
        ''' </summary>
        Private _state As Integer

        ''' <summary>
        ''' Nothing counts as equal and returns 0; any other type throws; otherwise the integer
        ''' states decide the order, e.g. state 1 against state 3 gives a negative result.
        ''' </summary>
        Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
            If obj Is Nothing Then
                Return 0
            End If
            If TypeOf obj Is 三态值 = False Then
                Throw New Exception("““obj””必须为 三态值 类型")
            End If
            Return _state.CompareTo(CType(obj, 三态值)._state)
        End Function

        ''' <summary>
        ''' A Nothing string throws NullReferenceException at A.ToLower() before any state is
        ''' checked.
        ''' </summary>
        Public Overloads Shared Operator =(A As String, B As 三态值) As Boolean
            If "".IndexOf(A.ToLower()) = -1 Then
                If "".IndexOf(A) <> 0 Then
                    ' This branch compares A as given, case-sensitively, with the text for the
                    ' state; e.g. state 3 with A = "是" returns True, while state 2 with the same A
                    ' returns False.
                    Select Case B._state
                        Case 1
                            Return "未确定" = A
                        Case 2
                            Return "否" = A
                        Case 3
                            Return "是" = A
                        Case Else
                            Return False
                    End Select
                Else
                    Return False
                End If
            End If
            Select Case B._state
                Case 1
                    Return "" = A.ToLower()
                Case 2
                    Return "" = A.ToLower()
                Case 3
                    Return "" = A.ToLower()
                Case Else
                    Return False
            End Select
        End Operator

        ''' <summary>
        ''' Laid out branch for branch like operator =, with the same condition checks, but Case
        ''' Else returns True here.
        ''' </summary>
        Public Overloads Shared Operator <>(A As String, B As 三态值) As Boolean
            If "".IndexOf(A.ToLower()) = -1 Then
                If "".IndexOf(A) <> 0 Then
                    Select Case B._state
                        Case 1
                            Return "未确定" <> A
                        Case 2
                            Return "否" <> A
                        Case 3
                            Return "是" <> A
                        Case Else
                            Return True
                    End Select
                Else
                    Return False
                End If
            End If
            Select Case B._state
                Case 1
                    Return "" <> A.ToLower()
                Case 2
                    Return "" <> A.ToLower()
                Case 3
                    Return "" <> A.ToLower()
                Case Else
                    Return True
            End Select
        End Operator
    End Structure

End Module
End Namespace
