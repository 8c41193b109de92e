' Binds a numeric adjuster to a property on a control found by name at run time, alongside plain
' holders for image, link and text-colour data. The holder classes keep Friend fields that code in
' the assembly fills in, and expose them only through getter functions. For 数值调整,
' ResolveBoundProperty must run before AdjustValue. It calls BindControl to walk the control tree
' for the control named by Suffix, then picks the property named by Unit, and AdjustValue steps
' Value and writes it back through reflection.
Imports System.Reflection

Namespace ZENRILIN
Partial Friend Class CT图形图像
    Partial Public Class 彩色文字图像

#Region "控件相关"
        Public Class 图像信息
            Friend Region As Rectangle
            Friend Caption As String
            Friend Path As String
            ''' <summary>
            ''' 位置
            ''' </summary>
            Public Function GetRegion() As Rectangle
                Return Region
            End Function
            Public Function GetCaption() As String
                Return Caption
            End Function
            Public Function GetPath() As String
                Return Path
            End Function
        End Class

        ''' <summary>
        ''' The constructor takes the text first and stores it in Key, and stores the colour string
        ''' in Value.
        ''' </summary>
        Friend Structure StringItem
            Friend Key As String
            Friend Value As String
            Public Sub New(ByVal 内容 As String, ByVal 颜色 As String)
                Me.Value = 颜色
                Me.Key = 内容
            End Sub
        End Structure
        Public Class 链接
            Friend Target As String = ""
            Friend Text As String = ""
            Friend Locked As Boolean = False
            Friend Regions As New List(Of Rectangle)
            Friend Enabled As Boolean = True
            Friend Tooltip As String = ""
            Friend Caption As String = ""
            Friend LinkColor As Color = Color.Empty
            Public Function GetColor() As Color
                Return LinkColor
            End Function
            Public Function GetCaption() As String
                Return Caption
            End Function
            Public Function GetTarget() As String
                Return Target
            End Function
            Public Function GetText() As String
                Return Text
            End Function
            ''' <summary>
            ''' Returns the list itself rather than a copy, so a caller that adds or removes
            ''' rectangles changes this link's regions.
            ''' </summary>
            Public Function GetRegions() As List(Of Rectangle)
                Return Regions
            End Function
            Public Function IsEnabled() As Boolean
                Return Enabled
            End Function
            Public Function GetTooltip() As String
                Return Tooltip
            End Function
        End Class
        ''' <summary>
        ''' 图像编辑的所有链接区域
        ''' </summary>
        Public Class 链接编辑
            Friend Name As String = ""
            Friend 区域匹配 As Boolean = False
            ''' <summary>
            ''' The property cannot be reassigned, but the list it holds can still be filled or
            ''' cleared.
            ''' </summary>
            Public ReadOnly Property 位置 As New List(Of Rectangle)
            Public Function GetName() As String
                Return Name
            End Function
        End Class
        Public Class 图像链接
            Friend Source As String = ""
            Friend Description As String = ""
            Friend Area As Rectangle
            Friend Picture As Bitmap = Nothing
            Friend Title As String = ""
            Public Function GetTitle() As String
                Return Title
            End Function
            Public Function GetSource() As String
                Return Source
            End Function
            Public Function GetDescription() As String
                Return Description
            End Function
            Public Function GetArea() As Rectangle
                Return Area
            End Function
            Public Function GetPicture() As Bitmap
                Return Picture
            End Function
        End Class

#End Region
        Friend Class 数值调整
            Friend Prefix As String = ""
            Friend Suffix As String = ""
            Friend TargetControl As Control = Nothing
            Friend BoundControl As Control
            Friend Maximum As Decimal = 100
            Friend Minimum As Decimal = 0
            Friend Unit As String = ""
            Friend [Step] As Decimal = 1
            Friend Value As Decimal = 0
            Friend Bounds As New List(Of Rectangle)
            Private _boundProperty As PropertyInfo = Nothing
            Friend Label As String = ""
            ''' <summary>
            ''' B set to True steps Value up by Step and False steps it down, then the result is
            ''' clamped to Minimum..Maximum. For example, Value 98 with Step 5 and Maximum 100
            ''' becomes 103 and is clamped to 100.
            ''' </summary>
            Friend Sub AdjustValue(ByVal B As Boolean)
                Try
                    If BoundControl Is Nothing Then
                        Exit Sub
                    End If
                    If BoundControl.IsDisposed Then Exit Sub
                    ' Without a resolved property the call does nothing, so Value stays unchanged.
                    If _boundProperty Is Nothing Then Exit Sub
                    Value += [Step] * If(B, 1, -1)
                    If Value < Minimum Then Value = Minimum
                    If Value > Maximum Then Value = Maximum
                    If _boundProperty IsNot Nothing Then
                        ' Convert.ChangeType turns the Decimal into the property's own type before
                        ' it is assigned. If the conversion or setter throws, the Catch swallows
                        ' it, but Value has already been stepped.
                        _boundProperty.SetValue(BoundControl, Convert.ChangeType(Value, _boundProperty.PropertyType), Nothing)
                    End If
                Catch ex As Exception
                End Try
            End Sub
            ''' <summary>
            ''' Requires TargetControl as the root of the search. If no control or property matches,
            ''' _boundProperty stays as it was.
            ''' </summary>
            Friend Sub ResolveBoundProperty()
                If TargetControl Is Nothing Then Exit Sub
                Try
                    BindControl(TargetControl)
                    If BoundControl Is Nothing Then Exit Sub
                    If BoundControl.IsDisposed Then Exit Sub
                    ' Only public instance properties are considered, and only the first whose
                    ' name equals Unit, ignoring case, is kept.
                    Dim prps() As PropertyInfo = BoundControl.GetType().GetProperties(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.GetProperty)
                    For Each p As PropertyInfo In prps
                        If p.Name.ToLower = Unit.ToLower Then
                            _boundProperty = p
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
            End Sub
            ''' <summary>
            ''' Searches depth-first from Ctrl, comparing names with Suffix and ignoring case. A
            ''' matching control's children are not searched, but its siblings still are, so a later
            ''' match overwrites BoundControl. If nothing matches, BoundControl keeps its previous
            ''' value.
            ''' </summary>
            Friend Sub BindControl(ByVal Ctrl As Control)
                Try
                    If Ctrl.Name.ToLower = Suffix.ToLower Then
                        BoundControl = Ctrl
                    ElseIf Ctrl.HasChildren Then
                        For Each ctl As Control In Ctrl.Controls
                            BindControl(ctl)
                        Next
                    End If
                Catch ex As Exception
                End Try
            End Sub
        End Class
    End Class
End Class
End Namespace
