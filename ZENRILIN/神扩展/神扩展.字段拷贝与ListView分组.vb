' Extension helpers for three jobs: copying and comparing objects member by member through
' reflection, forwarding ListView, ListViewGroup, TreeView and Form settings to other calls of the
' library, and appending text to files. The copy routine reads each source field, then each source
' property, and passes the name and value to 给内部成员赋值2 for the target. The comparison reads each of
' A's members and looks it up on B by name. Both reflection routines catch errors one member at a
' time, so a member that fails is skipped and the walk goes on.
Imports System.Reflection
Imports ZENRILIN.控件.Cell单元格.内容元素类型.下拉列表元素数据.下拉列表样式

Imports ZENRILIN.控件.ShenComboBox.类型.下拉列表样式

Imports ZENRILIN.控件.Form窗体.标题栏样式
Imports ZENRILIN.控件.Form窗体.边框形式
Imports ZENRILIN.神扩展.成员类型
Imports ZENRILIN.控件

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' Copies every instance and static member, public or not, from the source by name. A failure
    ''' on one member is swallowed, and the outer Try also swallows a failure before the loops, such
    ''' as a null source.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub 拷贝字段属性值到(ByVal 拷贝源 As Object, ByRef 拷贝目标 As Object, Optional 忽略的字段或属性名称() As String = Nothing)
        Try
            ' This list starts as the ignore list, lower-cased, so matching is case-insensitive:
            ' passing "NAME" skips a member named Name.
            Dim 已拷贝属性或字段名称集合 As New List(Of String)
            If 忽略的字段或属性名称 IsNot Nothing Then
                For Each 忽略属性名称 As String In 忽略的字段或属性名称
                    已拷贝属性或字段名称集合.Add(忽略属性名称.ToLower)
                Next
            End If

            Dim 拷贝标志 As BindingFlags = BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

            Dim Type拷贝源 As Type = 拷贝源.GetType
            Dim Type拷贝源Fields() As Reflection.FieldInfo = Type拷贝源.GetFields(拷贝标志)
            Dim Type拷贝源Propertys() As Reflection.PropertyInfo = Type拷贝源.GetProperties(拷贝标志)
            Dim 拷贝源Fields() As Reflection.FieldInfo = 拷贝源.GetType.GetFields(拷贝标志)
            Dim 拷贝源Propertys() As Reflection.PropertyInfo = 拷贝源.GetType.GetProperties(拷贝标志)

            ' Fields are all handled before properties, so the target receives field values first
            ' and property values after them.
            For Each 拷贝源Single In Type拷贝源Fields
                If 已拷贝属性或字段名称集合.Contains(拷贝源Single.Name.ToLower) Then Continue For
                ' Besides an exact name match, this check is aimed at fields whose name, minus its
                ' first character, is an ignored name that the source also has as a property, such
                ' as a field _Text next to an ignored property Text.
                If 拷贝源Single.Name.StartsWith("") AndAlso 已拷贝属性或字段名称集合.Contains(拷贝源Single.Name.ToLower.ToLower.Substring(1)) AndAlso 包含(拷贝源Propertys, Function(属性) 属性.Name.ToLower = 拷贝源Single.Name.ToLower.Substring(1)) Then Continue For
                Try
                    给内部成员赋值2(拷贝目标, 拷贝源Single.Name, 拷贝源Single.GetValue(拷贝源), 成员类型.所有)
                Catch ex As Exception
                End Try
            Next

            ' An indexed property throws on GetValue with no index arguments, and the Catch below
            ' skips it.
            For Each 拷贝源Single In Type拷贝源Propertys
                If 已拷贝属性或字段名称集合.Contains(拷贝源Single.Name.ToLower) Then Continue For
                Try
                    给内部成员赋值2(拷贝目标, 拷贝源Single.Name, 拷贝源Single.GetValue(拷贝源, Nothing), 成员类型.所有)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns True unless some member has a null value on one object but not on the other, or two
    ''' non-null values whose ToString texts differ. The text comparison is case-sensitive, because
    ''' the False argument means case is not ignored.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function 字段属性值都相同(Of T As Class)(ByVal A对象 As T, B对象 As T) As Boolean
        Dim bf As BindingFlags
        Try
            ' Static members are included, so shared fields and properties are compared too.
            bf = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.IgnoreCase Or BindingFlags.Public Or BindingFlags.NonPublic
            Dim uinfo = A对象.GetType()
            Dim finfos = uinfo.GetFields(bf)

            For Each finfo In finfos
                Try
                    Dim v1 = finfo.GetValue(A对象)
                    Dim v2 = Nothing
                    ' If B has no field of this name, GetField returns Nothing and the call
                    ' throws. The Catch then skips the field instead of reporting a difference.
                    v2 = B对象.GetType().GetField(finfo.Name, bf).GetValue(B对象)
                    If v1 Is Nothing AndAlso Not v2 Is Nothing Then
                        Return False
                    ElseIf Not v1 Is Nothing AndAlso v2 Is Nothing Then
                        Return False
                    ElseIf Not v1 Is Nothing AndAlso Not v2 Is Nothing AndAlso String.Compare(v1.ToString, v2.ToString, False) <> 0 Then
                        Return False
                    End If
                Catch ex As Exception
                    Continue For
                End Try
            Next
            ' Properties are checked only after every field has matched, and the first mismatch
            ' found returns False at once.
            Dim pinfos = uinfo.GetProperties(bf)

            For Each pinfo In pinfos
                Try
                    Dim v1 = pinfo.GetValue(A对象, Nothing)
                    Dim v2 = Nothing
                    v2 = B对象.GetType().GetProperty(pinfo.Name, bf).GetValue(B对象, Nothing)
                    If v1 Is Nothing AndAlso Not v2 Is Nothing Then
                        Return False
                    ElseIf Not v1 Is Nothing AndAlso v2 Is Nothing Then
                        Return False
                    ElseIf Not v1 Is Nothing AndAlso Not v2 Is Nothing AndAlso String.Compare(v1.ToString, v2.ToString, False) <> 0 Then
                        Return False
                    End If
                Catch ex As Exception
                    Continue For
                End Try
            Next

        Catch ex As Exception

        End Try
        ' This is also reached when A对象 is Nothing, because the GetType call throws and the outer
        ' Catch swallows it.
        Return True
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub 设置分组页脚文本(ByVal Gp As ListViewGroup, ByVal 页脚文本 As String)

        ' Each group helper here forwards directly to one library call on the group.
        Gp.设置页脚文本(页脚文本)
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub 设置分组副标题(ByVal Gp As ListViewGroup, ByVal 副标题 As String)
        Gp.设置副标题(副标题)
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub 折叠(ByVal Gp As ListViewGroup)
        ' Collapse and expand (below) use the same call, with True and False.
        Gp.设置是否折叠分组(True)
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub 隐藏标题行(ByVal Gp As ListViewGroup)
        Gp.设置标题行()
    End Sub
    <System.Runtime.CompilerServices.Extension>
    Public Sub 显示标题行(ByVal Gp As ListViewGroup)
        Gp.设置显示标题行()
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub 展开(ByVal Gp As ListViewGroup)
        Gp.设置是否折叠分组(False)
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub 设置分组可折叠(ByVal Lv As System.Windows.Forms.ListView)
        ' Group-level collapse settings above rely on the ListView supporting collapsible groups,
        ' which this call sets.
        Lv.设置支持分组折叠()
    End Sub

    ''' <summary>用左上角小箭头点击排序，而不是直接点击表头</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub 设置允许点击表头排序(ByVal Lv As System.Windows.Forms.ListView)
        ' Double buffering is switched on before the sort mode is chosen, here and in the
        ' direct-click version below.
        Lv.设置是否支持双缓冲()
        Lv.设置表头箭头排序()
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub 强制开启双缓冲(ByVal Lv As System.Windows.Forms.ListView)
        Lv.设置是否支持双缓冲()
    End Sub

    ''' <summary>不带小箭头，直接点击表头排序</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub 设置禁止点击表头排序(ByVal Lv As System.Windows.Forms.ListView)
        Lv.设置是否支持双缓冲()
        Lv.设置表头直接排序()
    End Sub

    ''' <summary>ListView使用操作系统的普通风格，类似RJ（仅限本库自己定义的控件，不能用到其他开发者的）</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub 使用操作系统风格(ByVal Lv As System.Windows.Forms.ListView)
        Lv.要求使用操作系统默认的外观()
    End Sub

    ''' <summary>TreeView使用操作系统的普通风格，类似RJ（仅限本库自己定义的控件，不能用到其他开发者的）</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub 使用操作系统风格(ByVal Tv As System.Windows.Forms.TreeView)
        Tv.要求使用操作系统默认的外观()
    End Sub

    ''' <summary>
    ''' Following and cancelling (below) share one call, whose last argument is False to follow and
    ''' True to stop.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub 跟随宿主窗体移动(ByVal 要移动的窗体 As System.Windows.Forms.Form, ByVal 要跟随哪个窗体 As System.Windows.Forms.Form, Optional ByVal 跟随锚定方向 As 控件.Form窗体.锚定方向 = 控件.Form窗体.锚定方向.左上)
        要移动的窗体.设置随宿主窗体移动的窗体(要跟随哪个窗体, 跟随锚定方向, False)
    End Sub

    ''' <summary>
    ''' The anchor passed when cancelling is always 左上, whatever anchor was used to follow.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub 取消跟随宿主窗体移动(ByVal 要移动的窗体 As System.Windows.Forms.Form, ByVal 要跟随哪个窗体 As System.Windows.Forms.Form)
        要移动的窗体.设置随宿主窗体移动的窗体(要跟随哪个窗体, 控件.Form窗体.锚定方向.左上, True)
    End Sub

    ''' <summary>向文本文件尾部追加文本</summary>
    ''' <param name="S">将要追加的文本</param>
    ''' <param name="文本文件路径">文本文件路径</param>
    ''' <param name="追加回车换行">追加后是否换行</param>
    <System.Runtime.CompilerServices.Extension>
    Public Sub 追加到文本文件结尾(ByVal S As String, ByVal 文本文件路径 As String, Optional 追加回车换行 As Boolean = True)
        ' With the line break on, S = "abc" appends "abc" followed by CR LF. With it off, only
        ' "abc" is written.
        Dim s成文本 As String = ""
        If 追加回车换行 = True Then
            s成文本 = vbCrLf
        End If
        ' AppendAllText creates the file if it does not exist. This overload writes UTF-8 without
        ' a byte-order mark.
        System.IO.File.AppendAllText(文本文件路径, S & s成文本)
    End Sub

    ''' <summary>向文本文件尾部追加文本，并使用指定的编码</summary>
    ''' <param name="S">将要追加的文本</param>
    ''' <param name="文本文件路径">文本文件路径</param>
    ''' <param name="编码">文件编码</param>
    ''' <param name="追加回车换行">追加后是否换行</param>
    <System.Runtime.CompilerServices.Extension>
    Public Sub 追加到文本文件结尾(ByVal S As String, ByVal 文本文件路径 As String, 编码 As System.Text.Encoding, Optional 追加回车换行 As Boolean = True)
        Dim s成文本 As String = ""
        If 追加回车换行 = True Then
            s成文本 = vbCrLf
        End If
        ' The caller's encoding applies only to the text appended now, not to what the file
        ' already holds.
        System.IO.File.AppendAllText(文本文件路径, S & s成文本, 编码)
    End Sub

    ''' <summary>向文本文件尾部追加文本</summary>
    ''' <param name="文本文件路径">文本文件路径</param>
    ''' <param name="追加文本">将要追加的文本</param>
    ''' <param name="追加回车换行">追加后是否换行</param>
    <System.Runtime.CompilerServices.Extension>
    Public Sub 追加文本到文本文件结尾(ByVal 文本文件路径 As String, ByVal 追加文本 As String, Optional 追加回车换行 As Boolean = True)
        ' Same as 追加到文本文件结尾, except the path comes first, so it extends the path string rather
        ' than the text.
        Dim s成文本 As String = ""
        If 追加回车换行 = True Then
            s成文本 = vbCrLf
        End If
        System.IO.File.AppendAllText(文本文件路径, 追加文本 & s成文本)
    End Sub
    ''' <summary>向文本文件尾部追加文本，并使用指定的编码</summary>
    ''' <param name="文本文件路径">文本文件路径</param>
    ''' <param name="追加文本">将要追加的文本</param>
    ''' <param name="编码">文件编码</param>
    ''' <param name="追加回车换行">追加后是否换行</param>
    <System.Runtime.CompilerServices.Extension>
    Public Sub 追加文本到文本文件结尾(ByVal 文本文件路径 As String, ByVal 追加文本 As String, 编码 As System.Text.Encoding, Optional 追加回车换行 As Boolean = True)
        Dim s成文本 As String = ""
        If 追加回车换行 = True Then
            s成文本 = vbCrLf
        End If
        ' The line break is joined to the text before writing, so text and break go out in one
        ' append call.
        System.IO.File.AppendAllText(文本文件路径, 追加文本 & s成文本, 编码)
    End Sub

End Module


End Namespace
