' Call holders of the library's code (README: "ZENRILIN: hidden strings and proxy sites").
' A call written as Holder.Invoke(args, Holder.Slot), Holder.Run(args, Holder.Slot) or
' Holder.Slot.Invoke(args) runs the framework call the slot stands for; each slot is a delegate
' that holds that call. This file uses the framework only.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading

Namespace ZENRILIN

#Region "Bitmaps, threads and waits"
    ''' <summary>Copies an image as a new Bitmap.</summary>
    Friend NotInheritable Class ImageCopier
        Friend Shared ReadOnly NewBitmap As Func(Of Image, Image) = Function(i) New Bitmap(i)
        Friend Shared Function Invoke(i As Image, f As Func(Of Image, Image)) As Image
            Return f(i)
        End Function
    End Class

    ''' <summary>Copies an image as a new Bitmap.</summary>
    Friend NotInheritable Class BitmapCopier
        Friend Shared ReadOnly NewBitmap As Func(Of Image, Bitmap) = Function(i) New Bitmap(i)
        Friend Shared Function Invoke(i As Image, f As Func(Of Image, Bitmap)) As Bitmap
            Return f(i)
        End Function
    End Class

    ''' <summary>Runs a method on a thread of the pool, without waiting for it.</summary>
    Friend NotInheritable Class ThreadPoolRunner
        Friend Shared ReadOnly TaskRun As Action(Of Action) = Sub(a) Tasks.Task.Run(a)
        Friend Shared Sub Run(a As Action, f As Action(Of Action))
            f(a)
        End Sub
    End Class

    ''' <summary>Math.Round of a delay given in milliseconds.</summary>
    Friend NotInheritable Class MathRounder
        Friend Shared ReadOnly Round As Func(Of Single, Double) = Function(v) Math.Round(v)
        Friend Shared Function Invoke(v As Single, f As Func(Of Single, Double)) As Double
            Return f(v)
        End Function
    End Class

    ''' <summary>Thread.Sleep.</summary>
    Friend NotInheritable Class ThreadSleeper
        Friend Shared ReadOnly Sleep As Action(Of Integer) = AddressOf Thread.Sleep
        Friend Shared Sub Run(ms As Integer, f As Action(Of Integer))
            f(ms)
        End Sub
    End Class

    ''' <summary>Control.Invoke of a method that takes the control; BeginInvoke when asked not to wait.</summary>
    Friend NotInheritable Class ControlInvoker
        Friend Shared ReadOnly InvokeOrBeginInvoke As Action(Of Control, Action(Of Control), Boolean) =
            Sub(c, a, noWait)
                If noWait Then c.BeginInvoke(a, c) Else c.Invoke(a, c)
            End Sub
        Friend Shared Sub Invoke(c As Control, a As Action(Of Control), noWait As Boolean, f As Action(Of Control, Action(Of Control), Boolean))
            f(c, a, noWait)
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Names: a member's Name (MemberName), a name as compared (TrimmedName: trimmed, a guess),
    ''' a type's FullName (TypeFullName), a value as text (AsText), an API method's ParameterBlock.
    ''' </summary>
    Friend NotInheritable Class NameReader
        Friend Shared ReadOnly MemberName As Func(Of Object, Object) = Function(m) DirectCast(m, MemberInfo).Name
        Friend Shared ReadOnly TrimmedName As Func(Of Object, Object) = Function(s) CStr(s).Trim()
        Friend Shared ReadOnly TypeFullName As Func(Of Object, Object) = Function(t) DirectCast(t, Type).FullName
        Friend Shared ReadOnly AsText As Func(Of Object, Object) = Function(v) CStr(v)
        Friend Shared ReadOnly ParameterBlock As Func(Of Object, Object) = Function(m) m.ParameterBlock
        Friend Shared Function Run(o As Object, slot As Func(Of Object, Object)) As Object
            Return slot(o)
        End Function
    End Class

#Region "Colours, files, resources, data, text, objects (module 神扩展)"
    ''' <summary>The colour at a position from 0 to 1 between two colours.</summary>
    Friend NotInheritable Class ColorGradientHolder
        Friend Shared ReadOnly Blend As Func(Of Color, Color, Single, Color) =
            Function(a, b, t)
                t = Math.Max(0.0F, Math.Min(1.0F, t))
                Return Color.FromArgb(CInt(a.A + (CInt(b.A) - a.A) * t), CInt(a.R + (CInt(b.R) - a.R) * t),
                                      CInt(a.G + (CInt(b.G) - a.G) * t), CInt(a.B + (CInt(b.B) - a.B) * t))
            End Function
    End Class

    ''' <summary>The colour at a position from 0 to 1 along evenly spaced colours.</summary>
    Friend NotInheritable Class ColorArrayGradientHolder
        Friend Shared ReadOnly Blend As Func(Of Color(), Single, Color) =
            Function(c, t)
                If c.Length = 1 Then Return c(0)
                Dim p As Single = Math.Max(0.0F, Math.Min(1.0F, t)) * (c.Length - 1)
                Dim i As Integer = Math.Min(CInt(Math.Floor(p)), c.Length - 2)
                Return ColorGradientHolder.Blend(c(i), c(i + 1), p - i)
            End Function
    End Class

    ''' <summary>The files of a folder matching the given patterns, optionally without folder or extension.</summary>
    Friend NotInheritable Class FileLister
        Friend Shared ReadOnly GetFiles As Func(Of String, Boolean, String(), Boolean, Boolean, String()) =
            Function(folder, subFolders, patterns, nameOnly, noExtension)
                Dim found As New List(Of String)
                For Each p As String In If(patterns, {"*.*"})
                    found.AddRange(Directory.GetFiles(folder, p, If(subFolders, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)))
                Next
                Return found.Distinct().Select(Function(f) If(noExtension, If(nameOnly, Path.GetFileNameWithoutExtension(f), Path.ChangeExtension(f, Nothing)), If(nameOnly, Path.GetFileName(f), f))).ToArray()
            End Function
    End Class

    ''' <summary>The culture resources are read in.</summary>
    Friend NotInheritable Class ResourceCultureHolder
        Friend Shared ReadOnly CurrentUICulture As Func(Of CultureInfo) = Function() CultureInfo.CurrentUICulture
    End Class

    ''' <summary>Whether any column of a table matches.</summary>
    Friend NotInheritable Class ColumnMatcher
        Friend Shared ReadOnly AnyColumn As Func(Of DataColumnCollection, Func(Of DataColumn, Boolean), Boolean) =
            Function(cols, match) cols.Cast(Of DataColumn)().Any(match)
    End Class

    ''' <summary>Cuts a text into pieces of the given lengths, one after the other.</summary>
    Friend NotInheritable Class TextCutter
        Friend Shared ReadOnly CutByLengths As Func(Of String, UInteger(), String()) =
            Function(s, lengths)
                Dim parts As New List(Of String), at As Integer = 0
                For Each n As UInteger In lengths
                    If at >= s.Length Then Exit For
                    parts.Add(s.Substring(at, CInt(Math.Min(n, s.Length - at))))
                    at += CInt(n)
                Next
                Return parts.ToArray()
            End Function
    End Class

    ''' <summary>Joins the source items with the items of the second array put between them in turn.</summary>
    Friend NotInheritable Class ArrayInterleaver
        Friend Shared ReadOnly Interleave As Func(Of String(), String(), String) =
            Function(source, between)
                Dim sb As New Text.StringBuilder()
                For i As Integer = 0 To source.Length - 1
                    sb.Append(source(i))
                    If i < source.Length - 1 AndAlso i < between.Length Then sb.Append(between(i))
                Next
                Return sb.ToString()
            End Function
    End Class

    ''' <summary>String.Join with the text put between the items.</summary>
    Friend NotInheritable Class StringJoiner
        Friend Shared ReadOnly Join As Func(Of String(), String, String) = Function(source, between) String.Join(between, source)
    End Class

    ''' <summary>Sets every writable field and property of an object back to its type's default.</summary>
    Friend NotInheritable Class ObjectResetter
        Friend Shared ReadOnly ResetToDefaults As Action(Of Object) =
            Sub(o)
                Const all As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
                Dim zero = Function(t As Type) If(t.IsValueType, Activator.CreateInstance(t), Nothing)
                For Each f As FieldInfo In o.GetType().GetFields(all)
                    If Not f.IsInitOnly Then f.SetValue(o, zero(f.FieldType))
                Next
                For Each p As PropertyInfo In o.GetType().GetProperties(all)
                    If p.CanWrite AndAlso p.GetIndexParameters().Length = 0 Then p.SetValue(o, zero(p.PropertyType), Nothing)
                Next
            End Sub
    End Class
#End Region

#Region "Forms and controls (module 神扩展, 神扩展/神扩展.控件与统计.vb)"
    ''' <summary>Shows a bitmap on a form at an opacity from 0 to 255.</summary>
    Friend NotInheritable Class FormImageShower
        Friend Shared ReadOnly ShowAsBackground As Action(Of Form, Bitmap, Integer) =
            Sub(f, b, alpha)
                f.BackgroundImage = b
                f.ClientSize = b.Size
                f.Opacity = alpha / 255
            End Sub
        Friend Shared Sub Invoke(f As Form, b As Bitmap, alpha As Integer, slot As Action(Of Form, Bitmap, Integer))
            slot(f, b, alpha)
        End Sub
    End Class

    ''' <summary>The node at a path of node texts joined by the tree's PathSeparator, or Nothing.</summary>
    Friend NotInheritable Class TreePathFinder
        Friend Shared Function Find(t As TreeView, path As String) As TreeNode
            Dim nodes As TreeNodeCollection = t.Nodes, node As TreeNode = Nothing
            For Each part As String In path.Split({t.PathSeparator}, StringSplitOptions.None)
                node = nodes.Cast(Of TreeNode)().FirstOrDefault(Function(n) n.Text = part)
                If node Is Nothing Then Return Nothing
                nodes = node.Nodes
            Next
            Return node
        End Function
    End Class

    ''' <summary>Makes the folder a file is to be saved in.</summary>
    Friend NotInheritable Class ExportPathPreparer
        Friend Shared ReadOnly CreateFolder As Action(Of String, Boolean) =
            Sub(file, isFile)
                Dim folder As String = If(isFile, Path.GetDirectoryName(Path.GetFullPath(file)), file)
                Directory.CreateDirectory(folder)
            End Sub
        Friend Shared Sub Invoke(file As String, isFile As Boolean, slot As Action(Of String, Boolean))
            slot(file, isFile)
        End Sub
    End Class

    ''' <summary>Button images: a shield for an elevated step, a given icon, or none.</summary>
    Friend NotInheritable Class ButtonShieldSetter
        Friend Shared ReadOnly ShowShield As Action(Of Button) = Sub(b) ButtonIconSetter.SetIcon(b, New Icon(SystemIcons.Shield, 16, 16).ToBitmap())
        Friend Shared ReadOnly ClearImage As Action(Of Button) = Sub(b) b.Image = Nothing
        Friend Shared Sub Invoke(b As Button, slot As Action(Of Button))
            slot(b)
        End Sub
    End Class

    Friend NotInheritable Class ButtonIconSetter
        Friend Shared ReadOnly SetIcon As Action(Of Button, Bitmap) =
            Sub(b, icon)
                b.Image = icon
                b.ImageAlign = ContentAlignment.MiddleLeft
                b.TextImageRelation = TextImageRelation.ImageBeforeText
            End Sub
        Friend Shared Sub Invoke(b As Button, icon As Bitmap, slot As Action(Of Button, Bitmap))
            slot(b, icon)
        End Sub
    End Class

    ''' <summary>Window messages for the cue banner of text and combo boxes and the state of a progress bar.</summary>
    Friend NotInheritable Class CueBanner
        Private Declare Unicode Function SendMessage Lib "user32" Alias "SendMessageW" (hWnd As IntPtr, msg As Integer, wParam As IntPtr, lParam As String) As IntPtr
        Friend Const EM_SETCUEBANNER As Integer = &H1501, CB_SETCUEBANNER As Integer = &H1703, PBM_SETSTATE As Integer = &H410
        Friend Shared Sub Send(c As Control, msg As Integer, wParam As Integer, text As String)
            SendMessage(c.Handle, msg, New IntPtr(wParam), text)
        End Sub
    End Class

    Friend NotInheritable Class TextBoxWatermarkSetApi
        Friend Shared ReadOnly SetCueBanner As Action(Of TextBox, String) = Sub(t, s) CueBanner.Send(t, CueBanner.EM_SETCUEBANNER, 0, s)
        Friend Shared Sub Invoke(t As TextBox, s As String, slot As Action(Of TextBox, String))
            slot(t, s)
        End Sub
    End Class

    Friend NotInheritable Class TextBoxWatermarkClearApi
        Friend Shared ReadOnly ClearCueBanner As Action(Of TextBox) = Sub(t) CueBanner.Send(t, CueBanner.EM_SETCUEBANNER, 0, "")
        Friend Shared Sub Invoke(t As TextBox, slot As Action(Of TextBox))
            slot(t)
        End Sub
    End Class

    Friend NotInheritable Class ComboBoxWatermarkSetApi
        Friend Shared ReadOnly SetCueBanner As Action(Of ComboBox, String) = Sub(c, s) CueBanner.Send(c, CueBanner.CB_SETCUEBANNER, 0, s)
        Friend Shared Sub Invoke(c As ComboBox, s As String, slot As Action(Of ComboBox, String))
            slot(c, s)
        End Sub
    End Class

    Friend NotInheritable Class ComboBoxWatermarkClearApi
        Friend Shared ReadOnly ClearCueBanner As Action(Of ComboBox) = Sub(c) CueBanner.Send(c, CueBanner.CB_SETCUEBANNER, 0, "")
        Friend Shared Sub Invoke(c As ComboBox, slot As Action(Of ComboBox))
            slot(c)
        End Sub
    End Class

    ''' <summary>Sets a progress bar's state (Win7特性.进度条状态 正常, 错误, 暂停 are PBST_NORMAL, _ERROR, _PAUSED).</summary>
    Friend NotInheritable Class ProgressBarStateSetter
        Friend Shared ReadOnly SetState As Action(Of ProgressBar, Integer) = Sub(p, state) CueBanner.Send(p, CueBanner.PBM_SETSTATE, state + 1, Nothing)
        Friend Shared Sub Invoke(p As ProgressBar, state As Integer, slot As Action(Of ProgressBar, Integer))
            slot(p, state)
        End Sub
    End Class

    ''' <summary>A form's title.</summary>
    Friend NotInheritable Class FormTitleReader
        Friend Shared ReadOnly FormText As Func(Of Form, String) = Function(f) f.Text
        Friend Shared Function Invoke(f As Form, slot As Func(Of Form, String)) As String
            Return slot(f)
        End Function
    End Class
#End Region

End Namespace
