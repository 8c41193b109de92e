' Declares the managed and interop types behind Windows taskbar and desktop-composition features.
' A thumbnail-toolbar button class keeps an icon copy and a state, and turns them into a
' sequentially laid-out struct that matches the array parameter of the ThumbBar methods on a COM
' taskbar interface. The rest is enums and structures that mirror native layouts for progress
' states, DWM thumbnails, blur-behind, frame margins, window attributes, accent policy, bitmap
' headers and themed-text options. None of these types calls another at run time, but field order
' and enum values must stay exactly as declared, because the marshaler copies them into native
' memory in that order.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace ZENRILIN
    Partial Public Class Win7特性

#Region "缩略图工具栏按钮"
        Partial Public Class 任务栏特效
            Partial Public Class 任务栏缩略图

                ''' <summary>
                ''' 任务栏缩略图按钮
                ''' </summary>
                Partial Public Class 控制按钮

                    ''' <summary>
                    ''' Backing field for 状态; BuildThumbButton copies its value unchanged into the
                    ''' native Flags field.
                    ''' </summary>
                    Private 状态_ As 缩略图按钮状态

                    ''' <summary>
                    ''' Only the state is set; the icon and tooltip stay unset, so the built button
                    ''' has a zero icon handle.
                    ''' </summary>
                    Public Sub New()
                        状态 = 缩略图按钮状态.启用
                    End Sub

                    Public Sub New(图标 As System.Drawing.Bitmap)
                        状态 = 缩略图按钮状态.启用
                        ' The incoming bitmap is copied, so the caller may dispose its own bitmap
                        ' afterwards without affecting this button.
                        Me.图标 = New System.Drawing.Bitmap(图标)
                    End Sub

                    Public Sub New(图标 As System.Drawing.Bitmap, 提示文本 As String)
                        状态 = 缩略图按钮状态.启用
                        Me.图标 = New System.Drawing.Bitmap(图标)
                        Me.提示文本 = 提示文本
                    End Sub

                    Public Property 状态() As 缩略图按钮状态
                        Get
                            Return 状态_
                        End Get
                        Set(ByVal value As 缩略图按钮状态)
                            状态_ = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Builds the native button from the current members. The mask always claims
                    ''' image, tooltip and flags, even when there is no icon; in that case Icon
                    ''' stays IntPtr.Zero. Each call creates a new icon handle from the bitmap.
                    ''' </summary>
                    Friend Function BuildThumbButton() As 缩略图控制按钮
                        Dim 按钮 As New 缩略图控制按钮
                        按钮.Tooltip = Me.提示文本
                        按钮.Mask = 缩略图按钮标志.图像 Or 缩略图按钮标志.提示 Or 缩略图按钮标志.标记
                        If Me.图标 IsNot Nothing Then
                            按钮.Icon = Me.图标.GetHicon()
                        End If
                        按钮.Id = CUInt(Me.ID)
                        按钮.Flags = Me.状态
                        Return 按钮
                    End Function

                End Class

                ''' <summary>
                ''' Fields are marshaled in declaration order, and CharSet Auto picks the Unicode
                ''' form on current Windows, so reordering or retyping any field changes the native
                ''' layout.
                ''' </summary>
                <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
                Friend Structure 缩略图控制按钮
                    <MarshalAs(UnmanagedType.U4)>
                    Public Mask As 缩略图按钮标志

                    Public Id As UInt32
                    Friend Bitmap As IntPtr
                    Public Icon As IntPtr

                    ''' <summary>
                    ''' The tooltip is marshaled inline as a fixed buffer of 260 characters, so a
                    ''' longer string is cut off.
                    ''' </summary>
                    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
                    Public Tooltip As String

                    <MarshalAs(UnmanagedType.U4)>
                    Public Flags As 缩略图按钮状态

                    ''' <summary>
                    ''' The number is wrapped directly as an icon handle. The Id is offset by 128:
                    ''' PostId 3 gives Id 131. Flags is left at 0, which is 启用.
                    ''' </summary>
                    Public Sub New(图标ID As UInt32, PostId As Integer, 提示信息 As String)
                        Icon = New IntPtr(图标ID)
                        Me.Id = CUInt(128 + PostId)
                        Mask = 缩略图按钮标志.图像 Or 缩略图按钮标志.提示 Or 缩略图按钮标志.标记
                        Tooltip = 提示信息
                    End Sub

                    ''' <summary>
                    ''' Same offset as the other constructor; GetHicon creates a fresh unmanaged
                    ''' icon handle, and a Nothing bitmap would throw here.
                    ''' </summary>
                    Public Sub New(图标图像 As System.Drawing.Bitmap, PostId As Integer, 提示信息 As String)
                        Icon = 图标图像.GetHicon()
                        Mask = 缩略图按钮标志.图像 Or 缩略图按钮标志.提示 Or 缩略图按钮标志.标记
                        Me.Id = CUInt(128 + PostId)
                        Tooltip = 提示信息
                    End Sub

                End Structure

                ''' <summary>
                ''' Bit values that are combined with Or to build the Mask field; each bit tells the
                ''' native side which other fields to read.
                ''' </summary>
                Friend Enum 缩略图按钮标志
                    图像 = &H2
                    提示 = &H4
                    标记 = &H8
                End Enum

                ''' <summary>
                ''' Bit flags copied into the button's Flags field, so several can be combined with
                ''' Or; 启用 is 0, meaning no bits are set.
                ''' </summary>
                Public Enum 缩略图按钮状态
                    ''' <summary>
                    ''' 默认，按钮将处于发布状态并可以点击
                    ''' </summary>
                    启用 = 0
                    ''' <summary>
                    ''' 禁用，按钮被隐藏，不能点击
                    ''' </summary>
                    禁用 = &H1
                    ''' <summary>
                    ''' 不能点击，按钮被关闭，不能点击
                    ''' </summary>
                    不可点击 = &H2
                    ''' <summary>
                    ''' 无边框，按钮在没有按钮边距情况下呈现按钮（对话框中核定设置的状态中常见，如"取消"按钮）
                    ''' </summary>
                    不使用背景 = &H4
                    ''' <summary>
                    ''' 隐藏，按钮不呈现并且不能点击
                    ''' </summary>
                    隐藏 = &H8
                End Enum

            End Class
        End Class
#End Region

#Region "任务栏特效"
        Partial Public Class 任务栏特效

            ''' <summary>
            ''' The methods must stay in exactly this order, because COM calls go through vtable
            ''' slots in declaration order; the inherited ITaskbarList and ITaskbarList2 members
            ''' come first for that reason. The COM contract requires HrInit to be called before the
            ''' other methods.
            ''' </summary>
            <ComImportAttribute(), InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown), Guid("ea1afb91-9e28-4b86-90e9-9e9f8a5eefaf")>
            Friend Interface ITaskbarList3

                ' ITaskbarList
                <PreserveSig>
                Sub HrInit()

                ''' <summary>
                ''' With PreserveSig on a Sub, a failing HRESULT is silently dropped. The members
                ''' below without it raise a COMException instead.
                ''' </summary>
                <PreserveSig>
                Sub AddTab(ByVal hwnd As IntPtr)

                <PreserveSig>
                Sub DeleteTab(ByVal hwnd As IntPtr)

                <PreserveSig>
                Sub ActivateTab(ByVal hwnd As IntPtr)

                <PreserveSig>
                Sub SetActiveAlt(ByVal hwnd As IntPtr)

                ' ITaskbarList2
                <PreserveSig>
                Sub MarkFullscreenWindow(ByVal hwnd As IntPtr, <MarshalAs(UnmanagedType.Bool)> ByVal fFullscreen As Boolean)

                ' ITaskbarList3
                Sub SetProgressValue(<InAttribute()> ByVal hwnd As IntPtr, <InAttribute()> ByVal ullCompleted As UInt64, <InAttribute()> ByVal ullTotal As UInt64)

                Sub SetProgressState(<InAttribute()> ByVal hwnd As IntPtr, <InAttribute()> ByVal tbpFlags As 任务栏缩略图.缩略图按钮标志)

                Sub RegisterTab(ByVal hwndTab As IntPtr, ByVal hwndMDI As IntPtr)
                Sub UnregisterTab(ByVal hwndTab As IntPtr)

                Sub SetTabOrder(ByVal hwndTab As IntPtr, ByVal hwndInsertBefore As IntPtr)
                Sub SetTabActive(ByVal hwndTab As IntPtr, ByVal hwndMDI As IntPtr, ByVal tbatFlags As 任务栏缩略图.缩略图按钮标志)

                ''' <summary>
                ''' cButtons gives the number of array elements the native side reads, so it must
                ''' not exceed the array length.
                ''' </summary>
                Sub ThumbBarAddButtons(ByVal hwnd As IntPtr, ByVal cButtons As UInt32, <MarshalAs(UnmanagedType.LPArray)> ByVal pButtons As Win7特性.任务栏特效.任务栏缩略图.缩略图控制按钮())

                Sub ThumbBarUpdateButtons(ByVal hwnd As IntPtr, ByVal cButtons As UInt32, <MarshalAs(UnmanagedType.LPArray)> ByVal pButtons As Win7特性.任务栏特效.任务栏缩略图.缩略图控制按钮())

                Sub ThumbBarSetImageList(ByVal hwnd As IntPtr, ByVal himl As IntPtr)

                Sub SetOverlayIcon(ByVal hwnd As IntPtr, ByVal hIcon As IntPtr, <MarshalAs(UnmanagedType.LPWStr)> ByVal pszDescription As String)

                Sub SetThumbnailTooltip(ByVal hwnd As IntPtr, <MarshalAs(UnmanagedType.LPWStr)> ByVal pszTip As String)
                Sub SetThumbnailClip(ByVal hwnd As IntPtr, ByRef prcClip As 神扩展.RECT)

                'ITaskbarList4...は略
            End Interface

            ''' <summary>
            ''' Values are powers of two above 1, mirroring the native progress flags; 任务栏进度条状态
            ''' below uses the same numbers.
            ''' </summary>
            Public Enum 任务栏状态
                NOPROGRESS = 0
                INDETERMINATE = 1
                NORMAL = 2
                [ERROR] = 4
                PAUSED = 8
            End Enum

            Public Enum 任务栏进度条状态
                ''' <summary>
                ''' 没有进度
                ''' </summary>
                没有进度 = 0
                ''' <summary>
                ''' 不确定
                ''' </summary>
                不确定 = 1
                ''' <summary>
                ''' 常规
                ''' </summary>
                常规 = 2
                ''' <summary>
                ''' 错误
                ''' </summary>
                错误 = 4
                ''' <summary>
                ''' 暂停
                ''' </summary>
                暂停 = 8
            End Enum

        End Class
#End Region

        ''' <summary>
        ''' Implicit values are 0, 1 and 2, which do not match 任务栏进度条状态, where 错误 is 4 and 暂停 is 8.
        ''' Any conversion between the two needs an explicit mapping.
        ''' </summary>
        Public Enum 进度条状态
            正常
            错误
            暂停
        End Enum

        ''' <summary>
        ''' Declared as a class, so it is marshaled by reference. Browsable(False) keeps it out of
        ''' designer property grids.
        ''' </summary>
        <Browsable(False)>
        <StructLayout(LayoutKind.Sequential)>
        Private Class DWM_THUMBNAIL_PROPERTIES
            Public Flags As UInt32
            Public Destination As System.Drawing.Rectangle
            Public Source As System.Drawing.Rectangle
            Public Opacity As Byte
            <MarshalAs(UnmanagedType.Bool)>
            Public Visible As Boolean
            <MarshalAs(UnmanagedType.Bool)>
            Public SourceClientAreaOnly As Boolean
        End Class

        ''' <summary>
        ''' Boolean fields in a structure marshal by default as 4-byte Win32 BOOL values, which
        ''' keeps this layout the same width as the native one.
        ''' </summary>
        Private Structure DWM_BLURBEHIND
            Public Flags As Integer
            Public Enable As Boolean
            Public Region As IntPtr
            Public TransitionOnMaximized As Boolean
        End Structure

        ''' <summary>
        ''' The native layout expects this order: left, right, top, bottom.
        ''' </summary>
        Private Structure MARGINS
            Public Left As Integer
            Public Right As Integer
            Public Top As Integer
            Public Bottom As Integer
        End Structure

        ''' <summary>
        ''' Only the first member has an explicit value, so the rest count up from it:
        ''' ExtendedFrameBounds is 9 and Last is 16. Inserting or removing a member shifts every
        ''' value after it.
        ''' </summary>
        Friend Enum DwmWindowAttribute As UInt32
            NcRenderingEnabled = 1
            NcRenderingPolicy
            TransitionsForceDisabled
            AllowNcPaint
            CaptionButtonBounds
            NonClientRtlLayout
            ForceIconicRepresentation
            Flip3DPolicy
            ExtendedFrameBounds
            HasIconicBitmap
            DisallowPeek
            ExcludedFromPeek
            Cloak
            Cloaked
            FreezeRepresentation
            Last
        End Enum

        Friend Enum AccentState
            ACCENT_DISABLED = 0
            ACCENT_ENABLE_GRADIENT = 1
            ACCENT_ENABLE_TRANSPARENTGRADIENT = 2
            ACCENT_ENABLE_BLURBEHIND = 3
            ACCENT_INVALID_STATE = 4
        End Enum

        ''' <summary>
        ''' Only the accent-policy attribute is declared; its Data pointer is paired with
        ''' AccentPolicy below.
        ''' </summary>
        Friend Enum WindowCompositionAttribute
            WCA_ACCENT_POLICY = 19
        End Enum

        ''' <summary>
        ''' Data points to an unmanaged block, and SizeOfData must give that block's byte count.
        ''' </summary>
        Friend Structure WindowCompositionAttributeData
            Public Attribute As WindowCompositionAttribute
            Public Data As IntPtr
            Public SizeOfData As Integer
        End Structure

        ''' <summary>
        ''' Four 4-byte fields, 16 bytes in all, which is the size that SizeOfData must report when
        ''' this struct is passed through Data.
        ''' </summary>
        Friend Structure AccentPolicy
            Public State As AccentState
            Public GradientColor As Integer
            Public AnimationId As Integer
            Public Flags As Integer
        End Structure

        ''' <summary>
        ''' Size holds the header's own byte count; nine Integers and two Shorts give 40.
        ''' </summary>
        Friend Structure BITMAPINFOHEADER
            Public Size As Integer
            Public Width As Integer
            Public Height As Integer
            Public Planes As Short
            Public BitCount As Short
            Public Compression As Integer
            Public SizeImage As Integer
            Public XPelsPerMeter As Integer
            Public YPelsPerMeter As Integer
            Public ClrUsed As Integer
            Public ClrImportant As Integer
        End Structure

        Friend Structure RGBQUAD
            Public Blue As Byte
            Public Green As Byte
            Public Red As Byte
            Public Reserved As Byte
        End Structure

        ''' <summary>
        ''' Holds exactly one RGBQUAD, so it only has room for one color-table entry.
        ''' </summary>
        Friend Structure BITMAPINFO
            Public Header As BITMAPINFOHEADER
            Public Colors As RGBQUAD
        End Structure

        ''' <summary>
        ''' Size must carry the marshaled byte size of this structure, and Flags selects which of
        ''' the later fields are used; the sequential order must match the native options structure.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)>
        Friend Structure DTTOPTS
            Public Size As Integer
            Public Flags As Integer
            Public TextColor As Integer
            Public BorderColor As Integer
            Public ShadowColor As Integer
            Public TextShadowType As Integer
            Public ShadowOffset As System.Drawing.Point
            Public BorderSize As Integer
            Public FontPropId As Integer
            Public ColorPropId As Integer
            Public StateId As Integer
            Public ApplyOverlay As Boolean
            Public GlowSize As Integer
            Public DrawTextCallback As Integer
            Public LParam As IntPtr
        End Structure

    End Class
End Namespace
