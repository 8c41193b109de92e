' A borderless form. CreateParams swaps the window style for a bare popup, either always or, when
' the version switch is on, only if OSVersion.GetVersionDecimals reports a first number above 7.
' Load records the form's size and, unless resizing is allowed, pins it, and OnSizeChanged snaps
' later changes back. Deactivate can close the form when it loses focus.
Imports System.ComponentModel

Namespace ZENRILIN
Public Class 极窄边框窗体

    ''' <summary>
    ''' Holds the outer Size captured in Load, which OnSizeChanged restores when resizing is not
    ''' allowed.
    ''' </summary>
    Private ReadOnly_ClientSize As Size
    ''' <summary>
    ''' Stays False until Load runs, so size changes made during construction are not undone.
    ''' </summary>
    Private blnLoad As Boolean = False


    ''' <summary>
    ''' 允许调整窗体大小
    ''' </summary>
    Private bln_ResizeFlag As Boolean

    ''' <summary>
    ''' 仅对Windows10或更高版本作用
    ''' </summary>
    Private bln_OnlyUsedWin10 As Boolean

    Public Sub New()
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' 允许调整窗体大小
    ''' </summary>
    ''' <returns></returns>
    Public Property 允许调整大小 As Boolean
        Get
            Return bln_ResizeFlag
        End Get
        Set(value As Boolean)
            bln_ResizeFlag = value
        End Set
    End Property

    ''' <summary>
    ''' 指示是否只在Windows10或更高版本才使用极窄边框效果，该效果在上述操作系统中将以原生系统样式显示。
    ''' </summary>
    ''' <returns></returns>
    <Description("指示是否只在Windows10或更高版本才使用极窄边框效果，该效果在上述操作系统中将以原生系统样式显示。")>
    Public Property 仅对Windows10或更高版本作用 As Boolean
        Get
            Return bln_OnlyUsedWin10
        End Get
        Set(value As Boolean)
            bln_OnlyUsedWin10 = value
        End Set
    End Property

    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Const WS_MINIMIZEBOX = &H20000
            Const WS_POPUP = &H80000000
            ' The designer keeps the base style so the form stays editable there.
            If Me.DesignMode Then Return MyBase.CreateParams
            Dim cp As CreateParams
            cp = MyBase.CreateParams
            If Me.仅对Windows10或更高版本作用 = False Then
                ' Assigning Style replaces every base style bit, so the caption and sizing frame
                ' are dropped.
                cp.Style = WS_POPUP Or WS_MINIMIZEBOX
                Return cp
            End If
            ' For a result like {10, 0}, 10 exceeds 7 and the popup style is applied; for {6, 1}
            ' the base style is kept; a Nothing or empty result falls back to popup.
            Dim intv() As Decimal = OSVersion.GetVersionDecimals()
            If intv Is Nothing Then
                cp.Style = WS_POPUP Or WS_MINIMIZEBOX
            Else
                ' Length converts to Boolean, so any non-empty array counts as True.
                If intv.Length Then
                    If intv(0) > 7 Then
                        cp.Style = WS_POPUP Or WS_MINIMIZEBOX
                    End If
                Else
                    cp.Style = WS_POPUP Or WS_MINIMIZEBOX
                End If
            End If
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' 失去焦点后自动关闭窗体
    ''' </summary>
    Private bln_FocusLostCloseFlag As Boolean

    ''' <summary>
    ''' 失去焦点后自动关闭窗体
    ''' </summary>
    ''' <returns></returns>
    Public Property 失去焦点后自动关闭窗体 As Boolean
        Get
            Return bln_FocusLostCloseFlag
        End Get
        Set(value As Boolean)
            bln_FocusLostCloseFlag = value
        End Set
    End Property


    Private Sub 极窄边框窗体_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        ' Closes on any loss of activation, including switching to another application.
        If Me.失去焦点后自动关闭窗体 = False Then Exit Sub
        Me.Close()
    End Sub

    Private Sub 极窄边框窗体_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.ReadOnly_ClientSize = Me.Size
        Me.blnLoad = True
        ' Fixing both limits to the loaded size blocks user resizing.
        If Me.允许调整大小 = False Then
            If Me.DesignMode = False Then
                Me.MinimumSize = Me.Size
                Me.MaximumSize = Me.Size
            End If
        End If
        If Me.仅对Windows10或更高版本作用 = False Then Exit Sub
        If Me.DesignMode Then Exit Sub
        Dim intv() As Decimal = OSVersion.GetVersionDecimals()
        If intv Is Nothing Then Exit Sub
        If intv.Length = 0 Then Exit Sub
        ' Only forms that kept the base style reach the Scale call below.
        If intv(0) > 7 Then Exit Sub
        Me.Scale(1.0F)
    End Sub

    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        MyBase.OnSizeChanged(e)
        If Me.DesignMode Then Exit Sub
        If Me.blnLoad = False Then Exit Sub
        If Me.允许调整大小 Then Exit Sub
        ' The resulting SizeChanged finds the size already restored and changes nothing more.
        Me.Size = Me.ReadOnly_ClientSize
    End Sub

    Private Sub 极窄边框窗体_Activated(sender As Object, e As EventArgs) Handles Me.Activated
    End Sub

End Class
End Namespace
