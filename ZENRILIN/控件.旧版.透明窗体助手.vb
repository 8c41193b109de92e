' Declares user32 and gdi32 entry points and matching structures for drawing a layered window. It
' also keeps a helper's event subscriptions in step with a form's control tree. The helper walks
' the tree from the owner form and subscribes each control's visibility, child-added,
' child-removed, location, parent, resize and dock events. The location, child-added, parent,
' resize and dock handlers end in a call to Reset. ComputeBounds maps a control to a rectangle in
' the owner's client coordinates.
Imports System.Runtime.InteropServices

Namespace ZENRILIN
Partial Public Class 控件
    Partial Public Class Form窗体
        ''' <summary>
        ''' ByRef structure parameters are passed as pointers, which is how UpdateLayeredWindow
        ''' receives its destination point, size, source point and blend arguments.
        ''' </summary>
        Private Class Win32
            <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
            Public Shared Function UpdateLayeredWindow(ByVal hwnd As IntPtr, ByVal hdcDst As IntPtr, ByRef pptDst As Point, ByRef psize As Size, ByVal hdcSrc As IntPtr, ByRef pprSrc As Point, ByVal crKey As Int32, ByRef pblend As BLENDFUNCTION, ByVal dwFlags As Int32) As Bool
            End Function

            <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
            Public Shared Function GetDC(ByVal hwnd As IntPtr) As IntPtr
            End Function

            <DllImport("user32.dll", ExactSpelling:=True)>
            Public Shared Function ReleaseDC(ByVal hWnd As IntPtr, ByVal tdc As IntPtr) As Integer
            End Function

            <DllImport("gdi32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
            Public Shared Function CreateCompatibleDC(ByVal hdc As IntPtr) As IntPtr
            End Function

            <DllImport("gdi32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
            Public Shared Function DeleteDC(ByVal hdc As IntPtr) As Bool
            End Function

            <DllImport("gdi32.dll", ExactSpelling:=True)>
            Public Shared Function SelectObject(ByVal hdc As IntPtr, ByVal bmp As IntPtr) As IntPtr
            End Function

            <DllImport("gdi32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
            Public Shared Function DeleteObject(ByVal hObject As IntPtr) As Bool
            End Function

            ''' <summary>
            ''' Mirrors the Win32 BOOL: with Integer as the default underlying type it marshals as a
            ''' 32-bit value, 0 for false and 1 for true.
            ''' </summary>
            Public Enum Bool
                [False] = 0
                [True]
            End Enum

            ''' <summary>
            ''' Four single-byte fields with Pack 1 give the exact 4-byte layout the native blend
            ''' argument expects: operation, flags, constant alpha, alpha format.
            ''' </summary>
            <StructLayout(LayoutKind.Sequential, Pack:=1)>
            Public Structure BLENDFUNCTION
                Public BlendOp As Byte
                Public BlendFlags As Byte
                Public SourceConstantAlpha As Byte
                Public AlphaFormat As Byte
            End Structure

            ''' <summary>
            ''' The order blue, green, red, alpha is how a 32-bit pixel lies in memory on
            ''' little-endian machines.
            ''' </summary>
            <StructLayout(LayoutKind.Sequential, Pack:=1)>
            Private Structure ARGB
                Public Blue As Byte
                Public Green As Byte
                Public Red As Byte
                Public Alpha As Byte
            End Structure

            ''' <summary>
            ''' VB structures lay out sequentially by default, so two Int32 fields match the native
            ''' POINT and, below, SIZE.
            ''' </summary>
            Public Structure Point
                Public X As Int32
                Public Y As Int32

                Public Sub New(ByVal newX As Int32, ByVal newY As Int32)
                    Me.X = newX
                    Me.Y = newY
                End Sub
            End Structure

            Public Structure Size
                Public Width As Int32
                Public Height As Int32

                Public Sub New(ByVal newWidth As Int32, ByVal newHeight As Int32)
                    Me.Width = newWidth
                    Me.Height = newHeight
                End Sub
            End Structure
        End Class

        ''' <summary>
        ''' 透明窗体帮助类
        ''' </summary>
        Partial Public Class 透明窗体助手
            ''' <summary>
            ''' Root of the tracked tree: bounds are measured relative to it, parent changes on it
            ''' are ignored, and resubscription always restarts from it.
            ''' </summary>
            Private _ownerForm As Form

            ''' <summary>
            ''' Returns ctrl's client area in the owner's client coordinates.
            ''' </summary>
            Private Function ComputeBounds(ByVal ctrl As Control) As Rectangle
                Dim result As Rectangle
                Try
                    ' The owner maps to its own full size at the origin, with no screen
                    ' conversion.
                    If ctrl.Equals(_ownerForm) Then
                        result = New Rectangle(0, 0, ctrl.Width, ctrl.Height)
                    Else
                        ' Point here is System.Drawing.Point, because the nested Win32.Point is
                        ' only in scope inside Win32.
                        Dim ctrlLocation As Point = ctrl.PointToScreen(New Point(0, 0))
                        Dim ownerLocation As Point = _ownerForm.PointToScreen(New Point(0, 0))
                        ' Both client origins are taken in screen space and subtracted, e.g.
                        ' control at (150,220) and owner at (100,200) give left 50, top 20.
                        Dim left As Integer = ctrlLocation.X - ownerLocation.X
                        Dim top As Integer = ctrlLocation.Y - ownerLocation.Y
                        Dim clientRect As Rectangle = ctrl.ClientRectangle
                        Dim width As Integer = clientRect.Width
                        clientRect = ctrl.ClientRectangle
                        result = New Rectangle(left, top, width, clientRect.Height)
                    End If
                Catch ex As Exception
                    ' Any exception, such as a null ctrl or no owner set, yields a 1x1 rectangle
                    ' at (-1,-1).
                    result = New Rectangle(-1, -1, 1, 1)
                End Try
                Return result
            End Function

            ''' <summary>
            ''' Subscribes ctrl and every descendant, depth-first; a null control is skipped, and an
            ''' exception silently ends the walk where it occurred.
            ''' </summary>
            Private Sub AttachHandlers(ByVal ctrl As Control)
                Try
                    If ctrl Is Nothing Then
                        Return
                    End If
                    AddHandler ctrl.VisibleChanged, New EventHandler(AddressOf Ctrl_VisibleChanged)
                    AddHandler ctrl.ControlRemoved, New ControlEventHandler(AddressOf Ctrl_ControlRemoved)
                    AddHandler ctrl.ControlAdded, New ControlEventHandler(AddressOf OnChildControlAdded)
                    AddHandler ctrl.LocationChanged, New EventHandler(AddressOf OnOwnerMoved)
                    AddHandler ctrl.ParentChanged, New EventHandler(AddressOf OnControlParentChanged)
                    AddHandler ctrl.Resize, New EventHandler(AddressOf OnOwnerResize)
                    AddHandler ctrl.DockChanged, New EventHandler(AddressOf OnOwnerLayout)

                    If ctrl.HasChildren Then
                        For Each childCtrl As Control In ctrl.Controls
                            AttachHandlers(childCtrl)
                        Next
                    End If
                Catch ex As Exception
                End Try
            End Sub

            ''' <summary>
            ''' Unsubscribes ctrl and its descendants from the same seven events, the reverse of
            ''' AttachHandlers.
            ''' </summary>
            Private Sub AttachChildHandlers(ByVal ctrl As Control)
                Try
                    If ctrl IsNot Nothing Then
                        ' Removing with a fresh delegate works because VB delegates to the same
                        ' method on the same instance compare equal; removing one that was never
                        ' added does nothing.
                        RemoveHandler ctrl.VisibleChanged, New EventHandler(AddressOf Ctrl_VisibleChanged)
                        RemoveHandler ctrl.ControlRemoved, New ControlEventHandler(AddressOf Ctrl_ControlRemoved)
                        RemoveHandler ctrl.ControlAdded, New ControlEventHandler(AddressOf OnChildControlAdded)
                        RemoveHandler ctrl.LocationChanged, New EventHandler(AddressOf OnOwnerMoved)
                        RemoveHandler ctrl.ParentChanged, New EventHandler(AddressOf OnControlParentChanged)
                        RemoveHandler ctrl.Resize, New EventHandler(AddressOf OnOwnerResize)
                        RemoveHandler ctrl.DockChanged, New EventHandler(AddressOf OnOwnerLayout)

                        If ctrl.HasChildren Then
                            For Each childCtrl As Control In ctrl.Controls
                                AttachChildHandlers(childCtrl)
                            Next
                        End If
                    End If
                Catch ex As Exception
                End Try
            End Sub

            ''' <summary>
            ''' A null sender or any control other than the owner triggers Reset.
            ''' </summary>
            Private Sub OnControlParentChanged(ByVal sender As Object, ByVal e As EventArgs)
                If sender IsNot Nothing AndAlso sender.Equals(_ownerForm) Then
                    Return
                End If
                Reset()
            End Sub

            ''' <summary>
            ''' Resize and dock changes on any tracked control go straight to Reset without touching
            ''' subscriptions.
            ''' </summary>
            Private Sub OnOwnerResize(ByVal sender As Object, ByVal e As EventArgs)
                Reset()
            End Sub

            Private Sub OnOwnerLayout(ByVal sender As Object, ByVal e As EventArgs)
                Reset()
            End Sub

            ''' <summary>
            ''' Unsubscribing the whole tree before resubscribing gives the new control and its
            ''' children handlers while existing controls keep one subscription per event instead of
            ''' doubling.
            ''' </summary>
            Private Sub OnChildControlAdded(ByVal sender As Object, ByVal e As ControlEventArgs)
                AttachChildHandlers(_ownerForm)
                AttachHandlers(_ownerForm)
                Reset()
            End Sub

            ''' <summary>
            ''' A move of any tracked control rebuilds subscriptions the same way before Reset,
            ''' keeping every control at a single handler per event.
            ''' </summary>
            Private Sub OnOwnerMoved(ByVal sender As Object, ByVal e As EventArgs)
                AttachChildHandlers(_ownerForm)
                AttachHandlers(_ownerForm)
                Reset()
            End Sub
        End Class
    End Class
End Class
End Namespace
