' Wraps a system-drawn button that shows a note text and an optional image by sending window
' messages to its native handle. The constructor sets FlatStyle.System so the native button draws
' itself, and CreateParams ORs extra style bits into the window. Setting 说明 or calling SetImage
' reads Handle, which creates the window if it does not exist yet. SetImage turns the bitmap into
' an icon handle and keeps that handle so the previous one can be destroyed on the next call.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace ZENRILIN
<Designer(GetType(WIN7BTNDesigner))>
Partial Friend Class Win7命令按钮

    Private _image As Bitmap = Nothing
    Private _note As String = "" '将此空字符串改掉，就会强制给控件加默认值了
    Private _hIcon As IntPtr = IntPtr.Zero

    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function SendMessage(p0 As IntPtr, p1 As Integer, p2 As Integer, p3 As String) As Integer
    End Function

    Friend Class NativeMethods2
        <DllImport("user32.dll", CharSet:=CharSet.Auto)>
        Friend Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As IntPtr
        End Function

        <DllImport("user32.dll")>
        Friend Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Boolean
        End Function

    End Class

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.Style = cp.Style Or 14
            Return cp
        End Get
    End Property
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()
        Me.FlatStyle = FlatStyle.System
    End Sub

    <DefaultValue("")>
    Public Property 说明 As String
        Set(value As String)
            _note = value
            ' Nothing becomes an empty string, so the getter never returns Nothing and a string is
            ' always sent below.
            If _note Is Nothing Then
                _note = ""
            End If
            SendMessage(Me.Handle, 5641, 0, _note)
        End Set
        Get
            Return _note
        End Get
    End Property

    Public Function GetImage() As Bitmap
        Return _image
    End Function

    Public Sub SetImage(value As Bitmap)
        _image = value
        Try
            Me.FlatStyle = FlatStyle.System
            If Not _image Is Nothing Then
                ' GetHicon makes a new icon handle on every call, which is why the previous one is
                ' destroyed below.
                Dim hIcon As IntPtr = _image.GetHicon()
                Dim x As Integer = hIcon.ToInt32()
                NativeMethods2.SendMessage(Me.Handle, 247, 1, x)
                ' The old icon is destroyed only after the button has been given the new one, so
                ' the button is never left holding a freed handle.
                If _hIcon <> IntPtr.Zero Then NativeMethods2.DestroyIcon(_hIcon)
                _hIcon = hIcon
            Else
                ' Passing 0 clears the button's image before the stored icon is released.
                NativeMethods2.SendMessage(Me.Handle, 247, 1, 0)
                If _hIcon <> IntPtr.Zero Then NativeMethods2.DestroyIcon(_hIcon)
                _hIcon = IntPtr.Zero
            End If
        Catch ex As Exception

        End Try
    End Sub


End Class
End Namespace
