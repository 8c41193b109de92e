' Provides design-time editors for a property grid. 字符串列表属性编辑器 offers a closed drop-down of
' strings taken from its array. The other three editors open a modal OpenFileDialog whose filter
' comes from their per-instance initialPath field. Each returns the chosen file name on OK, or the
' incoming value on cancel. The image and audio editors may overwrite initialPath during
' EditValue, and the new value stays for later calls on the same instance.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports ZENRILIN.神扩展

Namespace ZENRILIN
''' <summary>
''' 用于绑定做属性编辑器,，只需读取他的ValueArray数组就可以了，如果需要改变下拉框中的值，只需设置他的ValueArray数组
''' </summary>
Public Class 字符串列表属性编辑器
    Inherits StringConverter

    ''' <summary>
    ''' Leaves ValueArray as Nothing, so a caller has to set the array before the values are
    ''' queried.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(ByVal 字符串数组() As String)
        ValueArray = 字符串数组
    End Sub
    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returning True makes the list exclusive, so the grid accepts only entries from ValueArray
    ''' rather than free text.
    ''' </summary>
    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        ' A new collection is built on each call, so changes to ValueArray appear the next time
        ' the grid asks for values.
        Return New StandardValuesCollection(ValueArray)
    End Function
    Dim ValueArray() As String
End Class
''' <summary>
''' 此编辑器用于选择文件
''' </summary>
Public Class 文件选择属性编辑器
    Inherits UITypeEditor
    Private initialPath As String
    Public Sub New()
        initialPath = "init.txt"
    End Sub
    Public Overrides Function GetEditStyle(ByVal context As _
    ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As _
    ITypeDescriptorContext, ByVal provider As IServiceProvider, _
    ByVal value As Object) As Object

        Dim ap As Object
        Dim ifsd As New System.Windows.Forms.OpenFileDialog
        ifsd.Title = "选择文件"
        Dim s() As String
        ' Splits initialPath at semicolons, so "a.txt;*.log" gives two patterns, while the default
        ' "init.txt" gives one.
        If initialPath.Contains(";") Then
            s = initialPath.Split(";"c)
        Else
            s = {initialPath}
        End If
        Dim l As New List(Of String)
        Dim i As Int32
        Dim count As Int32 = s.Length - 1
        ' Each pattern serves as both the label and the filter, giving "a.txt|a.txt" and
        ' "*.log|*.log", which 合并成字符串 then receives with "|" as its separator.
        For i = 0 To count
            l.Add(String.Format("{0}|{1}", s(i), s(i)))
        Next
        ifsd.Filter = l.合并成字符串("|")
        ' Cancelling returns the original value, so the property is left unchanged.
        If ifsd.ShowDialog = Windows.Forms.DialogResult.OK Then
            ap = ifsd.FileName
        Else
            ap = value
        End If
        ifsd.Dispose()

        Return ap
    End Function
End Class


''' <summary>
''' 此编辑器用于选择图片文件
''' </summary>
Public Class 图片文件选择属性编辑器
    Inherits UITypeEditor
    Private initialPath As String
    Public Sub New()
        initialPath = "Libraries\img\bg.png"
    End Sub
    Public Overrides Function GetEditStyle(ByVal context As _
    ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As _
    ITypeDescriptorContext, ByVal provider As IServiceProvider, _
    ByVal value As Object) As Object

        Dim ap As Object
        ' The relative path resolves against the current working directory. When the file is
        ' found, the filter's pattern becomes that file's full path.
        If IO.File.Exists("Libraries\img\default.png") Then
            initialPath = IO.Path.GetFullPath("Libraries\img\default.png")
        End If
        Dim ifsd As New System.Windows.Forms.OpenFileDialog
        ifsd.Title = "选择文件"
        ' Produces a single filter entry labelled "Filter" whose pattern is initialPath.
        ifsd.Filter = $"Filter|{initialPath}"
        If ifsd.ShowDialog = Windows.Forms.DialogResult.OK Then
            ap = ifsd.FileName
        Else
            ap = value
        End If
        ifsd.Dispose()
        Return ap
    End Function
End Class


''' <summary>
''' 此编辑器用于选择音频文件
''' </summary>
Public Class 音频文件选择属性编辑器
    Inherits UITypeEditor
    Private initialPath As String
    Public Sub New()
        initialPath = "Libraries\Media\*.mp3"
    End Sub
    Public Overrides Function GetEditStyle(ByVal context As _
    ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As _
    ITypeDescriptorContext, ByVal provider As IServiceProvider, _
    ByVal value As Object) As Object

        Dim ap As Object
        ' This works as in the image editor: if the default file exists, the "*.mp3" pattern is
        ' placed in that file's full folder from then on.
        If IO.File.Exists("Libraries\Media\default.mp3") Then
            initialPath = IO.Path.Combine(IO.Path.GetDirectoryName(IO.Path.GetFullPath("Libraries\Media\default.mp3")), "*.mp3")
        End If
        Dim ifsd As New System.Windows.Forms.OpenFileDialog
        ifsd.Title = "选择文件"
        ' With no default file present, the filter is "Filter|Libraries\Media\*.mp3".
        ifsd.Filter = $"Filter|{initialPath}"
        If ifsd.ShowDialog = Windows.Forms.DialogResult.OK Then
            ap = ifsd.FileName
        Else
            ap = value
        End If
        ifsd.Dispose()

        Return ap
    End Function
End Class
End Namespace
