' Declares user32 functions for reading and writing window long values, releasing mouse capture
' and sending window messages. It also holds shared fields for border width, caption height, a
' resize mode, a flag, a size and two bitmaps, and one control reference per instance; the
' parameterless constructor does no work.
Namespace ZENRILIN
Partial Public Class 控件

    Partial Public Class Form窗体

        Private Declare Function GetWindowLongA Lib "user32" Alias "GetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer) As Integer

        Private Declare Function SetWindowLongA Lib "user32" Alias "SetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer

        Private Declare Function ReleaseCapture Lib "user32" Alias "ReleaseCapture" () As Integer

        Private Declare Function SendMessageA Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As Long

        ''' <summary>
        ''' Shared fields hold one value for all instances of the class, not one per form.
        ''' </summary>
        Private Shared _resizeBorderWidth, _captionHeight As Integer

        Private Shared _resizeMode As ReSizeMode

        Private Shared _isResizing As Boolean

        Private Shared _originalSize As System.Drawing.Size

        Private Shared ReadOnly _normalCursor, _resizeCursor As System.Drawing.Bitmap

        Private ReadOnly _hostControl As System.Windows.Forms.Control

        Public Sub New()

        End Sub

    End Class

End Class
End Namespace
