Option Explicit On
Option Strict On
Imports System.ComponentModel

Namespace ZENRILIN
    <Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    <DefaultEvent("点击链接")>
    Partial Class CALNONOR
        Inherits UserControl

        '内部使用变量
        Private _components As IContainer
        ''' <summary>
        ''' A designer-built user control, double-buffered on a transparent background, that keeps a
        ''' CT图形图像.彩色文字图像 renderer in DSL and exposes its settings as properties.
        ''' InitializeComponent creates the context menu and tooltip inside _components, which
        ''' Dispose releases. The TextOpacity and DecimalPlaces setters store the value, hand it to
        ''' DSL where shown, and then call HandleLinkClick with (-1, -1). Block access goes straight
        ''' through to DSL.块列表.
        ''' </summary>
        Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
        Friend WithEvents TToolStripMenuItem As ToolStripMenuItem
        Friend WithEvents ToolTip1 As ToolTip
        ''' <summary>
        ''' With WithEvents, any Handles clauses on this field's events move to whichever instance
        ''' is assigned and let go of the old one.
        ''' </summary>
        Private WithEvents _缓存绑定对象 As 变量绑定类
        Private _isDirty As Boolean
        Private _decimalPlaces As Integer
        Private _bottomY As Integer
        '缓存及临时使用的变量
        Private _cachedImage As IDisposable
        Private _textOpacity As Single
        Private _borderColor As Color
        Private _linkText As String
        Private _isDrawing As Boolean
        ''' <summary>
        ''' ReadOnly fixes the list reference after construction; the list's contents can still
        ''' change.
        ''' </summary>
        Private ReadOnly _links As List(Of CT图形图像.彩色文字图像.链接)
        Private _isHovering As Boolean
        Friend WithEvents DSL As CT图形图像.彩色文字图像
        Private _baseOffset As Integer
        Private _hasCustomColor As Boolean
        Private _linkColor As Color
        Private _hoverColor2 As Color
        Private _hoverColor As Color
        Private _underlineColor As Color
        Private _activeColor As Color
        Private _textRenderingHint As System.Drawing.Text.TextRenderingHint
        Private _isAutoSize As Boolean
        Private _isUnderlined As Boolean
        Private _isActivated As Boolean
        Private _image As Object
        Private _textOffset As Point
        Private _underlineStyle As CT图形图像.彩色文字图像._下划线
        Private _activeLink As Object
        Private _cachedBounds As Object
        Private _cachedText As Object
        Private _autoSize As Boolean
        Private _lastMouseLocation As Point
        Private _hasPendingLinks As Boolean
        Private _allowLinks As Boolean
        Private _backBuffer As Object
        Private _isInitialized As Boolean
        Private _hitTestCache As Object
        Private _isReadOnly As Boolean
        Private _alignment As Integer
        Private _baseOffset2 As Integer
        Private _autoWrap As Boolean
        Private _isBorderVisible As Boolean
        Friend WithEvents _边距 As 图形图像.切割边距
        Friend WithEvents _内部边距 As 内部边距
        Private _lineHeightScale As Single
        Private _linkEdits As List(Of CT图形图像.彩色文字图像.链接编辑)
        Private _cachedText2 As Object
        Private _cachedFont As Object
        Private _editTarget As Object
        Private _displayText As Object
        Private _updateMode As 更新方式
        Private _isLayoutPending As Boolean
        Private _accessibleText As Object

        ''' <summary>
        ''' SetCapture sends all mouse input to the given window until ReleaseCapture is called.
        ''' </summary>
        Private Declare Function SetCapture Lib "user32" (ByVal hwnd As Integer) As Integer
        Private Declare Function ReleaseCapture Lib "user32" () As Integer

        Public Event 完成变量编辑 As 完成变量编辑EventHandler

        ''' <summary>
        ''' With Just My Code on, the debugger steps over this method.
        ''' </summary>
        <DebuggerNonUserCode()>
        Protected Overrides Sub Dispose(disposing As Boolean)
            Try
                ' Components are released only on an explicit Dispose, not from the finalizer
                ' path.
                If disposing AndAlso _components IsNot Nothing Then _components.Dispose()
            Finally
                ' The base class is always disposed through Finally, even if disposing the
                ' components throws.
                MyBase.Dispose(disposing)
            End Try
        End Sub

        <DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me._components = New System.ComponentModel.Container()
            Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me._components)
            Me.TToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
            Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me._components)
            Me.ContextMenuStrip1.SuspendLayout()
            Me.SuspendLayout()
            '
            'ContextMenuStrip1
            '
            Me.ContextMenuStrip1.Font = New System.Drawing.Font("Microsoft YaHei UI", 9.0!)
            Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TToolStripMenuItem})
            Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
            Me.ContextMenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
            Me.ContextMenuStrip1.ShowImageMargin = False
            Me.ContextMenuStrip1.Size = New System.Drawing.Size(136, 26)
            '
            'TToolStripMenuItem
            '
            Me.TToolStripMenuItem.Name = "TToolStripMenuItem"
            Me.TToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
            Me.TToolStripMenuItem.Text = "内部名"
            '
            'ToolTip1
            '
            Me.ToolTip1.ShowAlways = True
            '
            'CALNONOR
            '
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
            Me.BackColor = System.Drawing.Color.Transparent
            Me.ContextMenuStrip = Me.ContextMenuStrip1
            Me.DoubleBuffered = True
            Me.Name = "CALNONOR"
            Me.Size = New System.Drawing.Size(163, 24)
            Me.ContextMenuStrip1.ResumeLayout(False)
            Me.ResumeLayout(False)
        End Sub

        ''' <summary>
        ''' DefaultValue only tells the designer which value counts as default and need not be
        ''' serialized; it does not set _borderColor, which the getter returns as it stands.
        ''' </summary>
        <Description("微软常用的一种颜色，此属性仅为方便复制颜色值存在，不起其他任何作用。")>
        <DefaultValue(GetType(Color), "0,51,153")>
        Public ReadOnly Property PresetColor As Color
            Get
                ' The designer description says this exists only for copying the colour value and
                ' has no other effect.
                Return _borderColor
            End Get
        End Property

        ''' <summary>
        ''' DefaultValue(0) makes the designer skip writing 0; the field starts at 0 like any
        ''' Single.
        ''' </summary>
        <DefaultValue(0)>
        Public Property TextOpacity As Single
            Get
                Return _textOpacity
            End Get
            Set(value As Single)
                _textOpacity = value
                ' Values outside 0 to 1 are clamped rather than rejected, so 1.5 is stored as 1.0
                ' and -0.2 as 0.0.
                If _textOpacity < 0.0F Then
                    _textOpacity = 0.0F
                End If
                If _textOpacity > 1.0F Then
                    _textOpacity = 1.0F
                End If
                ' The clamped value is pushed to the renderer before the redraw below, so the
                ' redraw uses the new opacity.
                DSL._文字透明度 = _textOpacity
                ' (-1, -1) lies outside the control's client area.
                HandleLinkClick(New Point(-1, -1))
            End Set
        End Property

        Public Sub ReleaseImage()
            ' Any exception from Dispose is swallowed, so this call never throws. When no image is
            ' cached, nothing happens.
            Try
                If _cachedImage IsNot Nothing Then
                    _cachedImage.Dispose()
                End If
            Catch ex As Exception
            End Try
        End Sub

        <DefaultValue(2)>
        <Description("当变量值为值类型且有小数时，指示应保留几位小数")>
        Public Property DecimalPlaces As Integer
            Get
                Return _decimalPlaces
            End Get
            Set(value As Integer)
                ' Any integer is stored as given without a range check, and the display is redrawn
                ' at once.
                _decimalPlaces = value
                ' Same order as in TextOpacity, but the value stays in _decimalPlaces and is not
                ' handed to DSL here.
                HandleLinkClick(New Point(-1, -1))
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the property grid; it returns DSL.块列表 as it is, and nothing here copies it.
        ''' </summary>
        <Browsable(False)>
        Public ReadOnly Property TextBlocks As List(Of CT图形图像.彩色文字图像.文本块)
            Get
                Return DSL.块列表
            End Get
        End Property

        ''' <summary>
        ''' As the Default property, it can be read as control(i) instead of control.Item(i).
        ''' </summary>
        <Browsable(False)>
        Default Public ReadOnly Property Item(index As Integer) As CT图形图像.彩色文字图像.文本块
            Get
                ' The index goes straight to the block list, so an index outside 0 to Count - 1
                ' throws ArgumentOutOfRangeException.
                Return DSL.块列表(index)
            End Get
        End Property

    End Class
End Namespace
