' Maps data between DataRow rows, plain objects and Windows Forms controls through reflection,
' with a few small conversion and dialog helpers. 从DataRow取值 fills an object's fields and
' properties from columns of the same name. 创建对象 builds one object and fills it, and 创建列表 repeats
' that for each row of a table. 从对象字段属性生成列 and 生成ListViewItem share one rule: a column's header
' text equals a member name. Columns are therefore generated first, then items are filled by
' matching header text back to member values.
Option Strict Off
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports DS封装
Imports ZENRILIN.神扩展.DORVAZO
Imports ZENRILIN.模板
Imports Microsoft.VisualBasic.CompilerServices

Namespace ZENRILIN.神扩展
Partial Module 神扩展

    ''' <summary>
    ''' 将Byte数组类型转换为相应尺寸的Bitmap对象
    ''' </summary>
    ''' <param name="S">Byte数组</param>
    ''' <returns>Bitmap对象</returns>
    <Extension>
    Public Function 转图像(S As Byte()) As Bitmap
        ' A Nothing array returns Nothing instead of throwing; an empty array still reaches the
        ' Bitmap constructor.
        If S Is Nothing Then
            Return Nothing
        Else
            ' The MemoryStream is not closed here because GDI+ needs the stream to stay open for
            ' as long as the Bitmap is used.
            Return New Bitmap(New IO.MemoryStream(S))
        End If
    End Function

    ''' <summary>
    ''' 获取布尔型的数值
    ''' </summary>
    ''' <param name="Bl">布尔值</param>
    ''' <returns>0或者1的Int16类型数值</returns>
    <Extension>
    Public Function 数值(Bl As Boolean) As Int16
        ' True gives 1 and False gives 0, returned as Int16.
        If Bl Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' 从DataRow中获取与对象的字段属性同名的列的值
    ''' </summary>
    ''' <typeparam name="T">需要获取数据的对象类型（该类型要求必须派生于一个类，不能为基础值类型和String）</typeparam>
    ''' <param name="要赋值的对象">数据填充到的对象</param>
    ''' <param name="R">数据源DataRow数据行</param>
    <Extension>
    <Obsolete> Public Sub 从DataRow取值(Of T As Class)(ByRef 要赋值的对象 As T, R As DataRow)
        ' This outer Try swallows any failure not caught per member, such as R being Nothing, so
        ' the caller never sees an exception and the object may be left partly filled.
        Try
            '获取当前类的所有字段(包括基类的)
            Dim Fis As FieldInfo() = 要赋值的对象.GetType _
            .GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.GetField)

            Dim Fif As FieldInfo
            For i As Int32 = 0 To Fis.Length - 1
                Fif = Fis(i)

                ' A member with no column of exactly the same name is skipped by jumping to the
                ' label at the end of the loop body.
                If 不包含(R.Table.Columns, Function(E) E.ColumnName = Fif.Name) Then GoTo 继续1F

                Try

                    ' DataRow stores missing values as DBNull rather than Nothing, which is why
                    ' both are tested next.
                    Dim V = R.Field(Of Object)(Fif.Name)

                    If V Is Nothing OrElse IsDBNull(V) Then
                        ' A null column clears the field; reflection turns Nothing into the
                        ' default value for value-type fields, such as 0 or False.
                        Fif.SetValue(要赋值的对象, Nothing)
                    Else
                        Dim tn = Fif.FieldType.FullName

                        Select Case tn
                            Case "System.Boolean"
                                ' Only the text "true" in any letter case, or "1", gives True; for
                                ' example "True" and 1 give True, while "yes" and 0 give False.
                                Fif.SetValue(要赋值的对象, V.ToString.ToLower = "true" OrElse V.ToString = "1")

                            Case "System.Windows.Forms.DataGridViewComboBoxCell"

                                If V.ToString.Trim.Length <> 0 Then
                                    ' For this case and the Bitmap case, the column value is read
                                    ' as a file path, and a blank or whitespace-only path leaves
                                    ' the member unchanged.
                                    Fif.SetValue(要赋值的对象, Image.FromStream(IO.File.OpenRead(V.ToString)))
                                End If

                            Case "System.Drawing.Bitmap"

                                If V.ToString.Trim.Length <> 0 Then
                                    Dim Img As Image = Image.FromStream(IO.File.OpenRead(V.ToString))

                                    Fif.SetValue(要赋值的对象, Img)
                                End If

                            Case Else

                                ' For example, a Decimal 12 column becomes 12 in an Int32 field; a
                                ' value that cannot be converted throws, is logged by the Catch
                                ' below, and leaves the member unchanged.
                                Fif.SetValue(要赋值的对象, Convert.ChangeType(V, Fif.FieldType))

                        End Select
                    End If

                Catch ex As Exception
                    跟踪8(String.Format("从数据行" & NameOf(R) & "中的列{0}取值为" & NameOf(Fif) & "的值发生错误！" & vbNewLine & "发生的具体错误为：{1}", Fif.Name, ex.Message), "", "5000", Nothing)
                End Try

继续1F:

            Next

            ' Properties follow the same rules as fields and run after them, so a property that
            ' writes to a field already set overrides that value.
            For Each Pif In 要赋值的对象.GetType _
            .GetProperties(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.GetProperty)

                If 不包含(R.Table.Columns, Function(E) E.ColumnName = Pif.Name) Then GoTo 继续2P

                Try

                    Dim V = R.Field(Of Object)(Pif.Name)

                    If V Is Nothing OrElse IsDBNull(V) Then
                        ' The last Nothing is the index argument for a non-indexed property;
                        ' setting a read-only property throws and is logged like any other
                        ' failure.
                        Pif.SetValue(要赋值的对象, Nothing, Nothing)
                    Else
                        Dim tn = Pif.PropertyType.FullName
                        Select Case tn
                            Case "System.Boolean"
                                Pif.SetValue(要赋值的对象, V.ToString.ToLower = "true" OrElse V.ToString = "1", Nothing)
                            Case "System.Windows.Forms.DataGridViewComboBoxCell"
                                If V.ToString.Trim.Length <> 0 Then
                                    Pif.SetValue(要赋值的对象, Image.FromStream(IO.File.OpenRead(V.ToString)), Nothing)
                                End If
                            Case "System.Drawing.Bitmap"
                                If V.ToString.Trim.Length <> 0 Then
                                    Dim img As Image = Image.FromStream(IO.File.OpenRead(V.ToString))
                                    Pif.SetValue(要赋值的对象, img, Nothing)
                                End If
                            Case Else
                                Pif.SetValue(要赋值的对象, Convert.ChangeType(V, Pif.PropertyType), Nothing)
                        End Select
                    End If

                Catch ex As Exception
                    跟踪8(String.Format("从数据行" & NameOf(R) & "中的列{0}取值为" & NameOf(Pif) & "的值发生错误！" & vbNewLine & "发生的具体错误为：{1}", Pif.Name, ex.Message), "", "5000", Nothing)
                End Try

继续2P:

            Next
        Catch ex As Exception
        End Try
    End Sub

    <Extension>
    Public Function 创建对象(Of T As Class)(R As DataRow) As T
        ' T needs a public parameterless constructor, or CreateInstance throws here, outside any
        ' Try.
        Dim E As T = CType(Activator.CreateInstance(GetType(T)), T)
        ' E is passed to the ByRef parameter, so it is filled in place before being returned.
        E.从DataRow取值(R)
        Return E
    End Function

    <Extension>
    <Obsolete("如果创建不了则会返回空值控件！")>
    Public Function 创建列表(Of T As Class)(Dt As DataTable) As List(Of T)

        ' A Nothing table returns 空值 instead of a list.
        If IsNothing(Dt) Then Return 空值

        Dim L As New List(Of T)

        遍历所有行(Dt, Sub(R) L.Add(R.创建对象(Of T)))

        ' A table with no rows also returns 空值 rather than an empty list, so callers must handle
        ' both outcomes.
        If L.Count = 0 Then Return 空值 Else Return L

    End Function

    <Extension>
    Public Function 询问(标题 As String, 问什么 As String, Optional 按钮 As 询问对话框按钮 = 询问对话框按钮.是和否) As DialogResult
        ' Any 按钮 value other than 是和否 shows OK and Cancel buttons; the string the method is called
        ' on becomes the caption.
        Return MessageBox.Show(问什么, 标题, If(按钮 = 询问对话框按钮.是和否, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxButtons.OKCancel), MessageBoxIcon.Question)
    End Function
    <Extension>
    Public Function 询问(问什么 As String, Optional 按钮 As 询问对话框按钮 = 询问对话框按钮.是和否) As DialogResult
        ' Same as the overload above, but the caption is always 信息Ⅰ.
        Return MessageBox.Show(问什么, 信息Ⅰ, If(按钮 = 询问对话框按钮.是和否, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxButtons.OKCancel), MessageBoxIcon.Question)
    End Function
    ''' <summary>
    ''' 根据给定的对象的字段属性在指定的ListView中生成列(标题文本为字段属性的名称)
    ''' </summary>
    ''' <param name="DGV">要添加列的ListView控件</param>
    ''' <param name="来源对象">用于生成列的来源对象</param>
    ''' <param name="先清空原有的列">是否清空ListView中原有的列</param>
    ''' <param name="排除字段或属性名">忽略字段或属性名造成生成列时的影响</param>
    <Extension>
    Public Sub 从对象字段属性生成列(DGV As ListView, 来源对象 As Object, Optional 先清空原有的列 As Boolean = True, Optional 排除字段或属性名 As String() = Nothing)
        ' With 先清空原有的列 False, the new columns are appended after the existing ones, and nothing
        ' stops duplicate headers.
        If 先清空原有的列 Then DGV.Columns.Clear()

        Dim T = 来源对象.GetType

        ' Fields are added before properties, and each column's header is the member name; names
        ' listed in 排除字段或属性名 are left out by exact match.
        T.获取所有字段(False).遍历(Sub(字段 As String) If 排除字段或属性名 Is Nothing OrElse Not 排除字段或属性名.Contains(字段) Then DGV.添加列(Of 字符串)(字段, False))
        T.获取所有属性(False).遍历(Sub(属性 As String) If 排除字段或属性名 Is Nothing OrElse Not 排除字段或属性名.Contains(属性) Then DGV.添加列(Of 字符串)(属性, False))

    End Sub

    <Extension>
    Public Sub 从对象字段属性生成列(DGV As ListView, 来源类型 As Type, Optional 先清空原有的列 As Boolean = True, Optional 排除字段或属性名 As String() = Nothing)
        ' This overload works from a Type, so no instance is needed; its rules match the object
        ' overload above.
        If 先清空原有的列 Then DGV.Columns.Clear()

        Dim T = 来源类型

        T.获取所有字段(False).遍历(Sub(字段 As String) If 排除字段或属性名 Is Nothing OrElse Not 排除字段或属性名.Contains(字段) Then DGV.添加列(Of 字符串)(字段, False))
        T.获取所有属性(False).遍历(Sub(属性 As String) If 排除字段或属性名 Is Nothing OrElse Not 排除字段或属性名.Contains(属性) Then DGV.添加列(Of 字符串)(属性, False))

    End Sub

    ''' <summary>
    ''' 获取一个Bitmap图像类型的颜色组成情况
    ''' </summary>
    ''' <param name="源图">图像</param>
    ''' <param name="色阶数">像素的色阶数，默认是根据此图像生成0-255的色阶数</param>
    ''' <returns>返回的数据是DS字典中的TripleEntryCollection泛型类型的键值集合，TripleEntryCollection为三个数据的存储方式</returns>
    <Extension>
    Public Function 获取颜色组成(源图 As Bitmap, Optional 色阶数 As Integer = 255) As TripleEntryCollection(Of Color, Integer, Single)
        ' Delegates to the three-argument overload, passing Nothing as its last argument.
        Return 获取颜色组成(源图, 色阶数, Nothing)
    End Function
    ''' <summary>
    ''' 获取一个Bitmap图像类型的颜色组成情况
    ''' </summary>
    ''' <param name="源图">图像</param>
    ''' <returns></returns>
    <Extension>
    Public Function 获取颜色组成(源图 As Image) As TripleEntryCollection(Of Color, Integer, Single)
        ' An Image that is not a Bitmap makes this cast throw; this overload passes 1 as the level
        ' count instead of the default 255.
        Return 获取颜色组成(CType(源图, Bitmap), 1, Nothing)
    End Function

    <Extension>
    Public Function 生成ListViewItem(Of T As Class)(来源对象 As T, Lv As ListView, Optional 添加Tag As Object = Nothing) As ListViewItem
        ' V is True, so the Case V branches below handle value types.
        Dim V = True
        Dim R As New ListViewItem

        ' Member values are taken once, when the item is built; later changes to the object do not
        ' update the item.
        Dim Fs = 获取所有字段(来源对象, False)
        Dim Ps = 获取所有属性(来源对象, False)

        For i = 0 To Lv.Columns.Count - 1

            ' Column 0 uses the item's own first subitem, its Text, and every later column adds
            ' one new subitem, so subitem count equals column count.
            Dim Si = If(i = 0, R.SubItems(0), R.SubItems.Add(""))

            Dim 列标题 = Lv.Columns(i)

            ' A field wins over a property with the same name, because properties are searched
            ' only when no field matches.
            Dim F = 其中一个(Fs, Function(E) E.名称 = 列标题.Text)

            If F.存在 Then
                If F.值 Is Nothing Then
                    Si.Text = ""
                Else
                    Select Case F.值.GetType.IsValueType

                        Case V
                            ' Both branches give ToString, and Nothing was already mapped to an
                            ' empty string above.
                            Si.Text = F.值.ToString
                        Case Else
                            Si.Text = If(F.值 Is Nothing, "", F.值.ToString)

                    End Select
                End If

            Else

                Dim P = 其中一个(Ps, Function(E) E.名称 = 列标题.Text)

                If P.存在 Then
                    If P.值 Is Nothing Then
                        Si.Text = ""
                    Else
                        Select Case P.值.GetType.IsValueType
                            Case V
                                Si.Text = P.值.ToString
                            Case Else
                                Si.Text = If(P.值 Is Nothing, "", P.值.ToString)
                        End Select
                    End If

                Else
                    ' A column whose header matches no member gets an empty cell.
                    Si.Text = ""
                End If

            End If

        Next

        ' Tag is always assigned, so with the default argument any previous Tag becomes Nothing.
        R.Tag = 添加Tag

        Return R
    End Function

End Module
End Namespace
