' Reflection helpers that find fields, properties and methods on an object or type by name, read
' their values and report facts about a field's declared type. Name lookups lower-case both sides
' and return the first match, checking fields before properties when both kinds are allowed.
' ReadMemberValue returns a member's value, while 获取内部成员 returns the FieldInfo or PropertyInfo
' itself; 获取字段 and 获取属性 cast its result. The bulk readers walk every field or property once and
' collect name-value pairs, and the Type overloads collect names only.
Imports System.Reflection
Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
    Partial Module 神扩展
        ''' <summary>
        ''' Returns the value of the first field or property whose name equals the given name when
        ''' both are lower-cased, so "COUNT" finds a field named count. 字段或属性名称 is an Object and
        ''' goes through CStr on each comparison. With 成员类型.所有, fields are searched first, so a
        ''' field hides a same-named property. A Nothing Obj or any failure in CStr or GetValue ends
        ''' in the Catch and yields Nothing, the same result as no match.
        ''' </summary>
        Friend Function ReadMemberValue(Obj As Object, 字段或属性名称 As Object, Optional 成员目标 As 成员类型 = 成员类型.所有) As Object
            Try
                ' FlattenHierarchy adds public and protected static members of base types; private
                ' members declared on base types are still not returned by GetFields or
                ' GetProperties.
                Dim BF As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.FlattenHierarchy Or BindingFlags.IgnoreCase Or BindingFlags.SetField Or BindingFlags.SetProperty
                Dim TP As Type = Obj.GetType
                Select Case 成员目标
                    Case 成员类型.所有
                        For Each oi As FieldInfo In TP.GetFields(BF)
                            If oi.Name.ToLower = CStr(字段或属性名称).ToLower Then Return oi.GetValue(Obj)
                        Next
                        For Each PI As PropertyInfo In TP.GetProperties(BF)
                            ' An indexed property throws here because no index arguments are
                            ' passed; the Catch then returns Nothing and properties later in the
                            ' list are not checked.
                            If PI.Name.ToLower = CStr(字段或属性名称).ToLower Then Return PI.GetValue(Obj, Nothing)
                        Next
                    Case 成员类型.字段
                        For Each oi As FieldInfo In TP.GetFields(BF)
                            If oi.Name.ToLower = CStr(字段或属性名称).ToLower Then Return oi.GetValue(Obj)
                        Next
                    Case 成员类型.属性
                        For Each PI As PropertyInfo In TP.GetProperties(BF)
                            If PI.Name.ToLower = CStr(字段或属性名称).ToLower Then Return PI.GetValue(Obj, Nothing)
                        Next
                End Select
                ' Reached when nothing matched, including when 成员目标 has a value no Case handles.
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Same lookup and ordering as ReadMemberValue, but returns the FieldInfo or PropertyInfo
        ''' rather than its value, so callers can read or write it later against any instance. A
        ''' Nothing Obj or a Nothing name throws inside the Try and returns Nothing.
        ''' </summary>
        <Extension> Public Function 获取内部成员(Of T As Class)(Obj As T, ByVal 字段或属性名称 As String, Optional ByVal 成员目标 As 成员类型 = 成员类型.所有) As Object
            Try
                Const 全部标志 As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.FlattenHierarchy Or BindingFlags.IgnoreCase Or BindingFlags.SetField Or BindingFlags.SetProperty
                Dim TP As Type = Obj.GetType
                Select Case 成员目标
                    Case 成员类型.所有
                        For Each oi As FieldInfo In TP.GetFields(全部标志)
                            If oi.Name.ToLower = 字段或属性名称.ToLower Then Return oi
                        Next
                        For Each PI As PropertyInfo In TP.GetProperties(全部标志)
                            If PI.Name.ToLower = 字段或属性名称.ToLower Then Return PI
                        Next
                    Case 成员类型.字段
                        For Each oi As FieldInfo In TP.GetFields(全部标志)
                            If oi.Name.ToLower = 字段或属性名称.ToLower Then Return oi
                        Next
                    Case 成员类型.属性
                        For Each PI As PropertyInfo In TP.GetProperties(全部标志)
                            If PI.Name.ToLower = 字段或属性名称.ToLower Then Return PI
                        Next
                End Select
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        <Extension> Public Function 获取字段(Of T As Class)(Obj As T, ByVal 字段名称 As String) As FieldInfo
            ' The lookup is limited to fields, so the object is either a FieldInfo or Nothing, and
            ' CType of Nothing gives Nothing.
            Return CType(获取内部成员(Obj, 字段名称, 成员类型.字段), FieldInfo)
        End Function
        ''' <summary>
        ''' Reads every field of Obj into a dictionary keyed by field name. Unlike the lookups
        ''' above, exceptions from GetType or GetValue are not caught and reach the caller.
        ''' </summary>
        <Extension> Public Function 获取所有字段(Of T As Class)(Obj As T, Optional ByVal 包含非公开 As Boolean = False) As DORVAZO.IniDictionary(Of Object)
            Dim BF As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.FlattenHierarchy Or BindingFlags.IgnoreCase Or BindingFlags.SetField Or BindingFlags.SetProperty
            ' Without 包含非公开, only public instance and public static fields are read; static fields
            ' of base types are left out because FlattenHierarchy is dropped.
            If Not 包含非公开 Then BF = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public
            Dim BB As New DORVAZO.IniDictionary(Of Object)
            For Each oi As FieldInfo In Obj.GetType.GetFields(BF)
                ' For a static field GetValue ignores the instance, so static and instance fields
                ' share one dictionary.
                BB.添加或设置(oi.Name, oi.GetValue(Obj))
            Next
            Return BB
        End Function
        ''' <summary>
        ''' Same scan as 获取所有字段, but each entry keeps the FieldInfo next to the value, so callers
        ''' can later write back through it.
        ''' </summary>
        <Extension> Public Function 获取所有字段II(Of T As Class)(Obj As T, Optional ByVal 包含非公开 As Boolean = False) As DORVAZO.DualValueEntryCollection(Of FieldInfo, Object)
            Dim BF As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.FlattenHierarchy Or BindingFlags.IgnoreCase Or BindingFlags.SetField Or BindingFlags.SetProperty
            If Not 包含非公开 Then BF = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public
            Dim BB As New DORVAZO.DualValueEntryCollection(Of FieldInfo, Object)
            For Each oi As FieldInfo In Obj.GetType.GetFields(BF)
                BB.添加或设置(oi.Name, oi, oi.GetValue(Obj))
            Next
            Return BB
        End Function
        <Extension> Public Function 获取所有属性(Of T As Class)(Obj As T, Optional ByVal 包含非公开 As Boolean = False) As DORVAZO.IniDictionary(Of Object)
            Dim BF As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.FlattenHierarchy Or BindingFlags.IgnoreCase Or BindingFlags.SetField Or BindingFlags.SetProperty
            If Not 包含非公开 Then BF = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public
            Dim BB As New DORVAZO.IniDictionary(Of Object)
            For Each oi As PropertyInfo In Obj.GetType.GetProperties(BF)
                ' Write-only properties and indexers are skipped because GetValue with no index
                ' arguments cannot read them; e.g. a List's Item indexer is left out while Count
                ' is kept.
                If Not oi.CanRead OrElse oi.GetIndexParameters().Length > 0 Then Continue For
                BB.添加或设置(oi.Name, oi.GetValue(Obj, Nothing))
            Next
            Return BB
        End Function
        ''' <summary>
        ''' Same filtering as 获取所有属性, but each entry also holds the PropertyInfo.
        ''' </summary>
        <Extension> Public Function 获取所有属性II(Of T As Class)(Obj As T, Optional ByVal 包含非公开 As Boolean = False) As DORVAZO.DualValueEntryCollection(Of PropertyInfo, Object)
            Dim BF As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.FlattenHierarchy Or BindingFlags.IgnoreCase Or BindingFlags.SetField Or BindingFlags.SetProperty
            If Not 包含非公开 Then BF = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public
            Dim BB As New DORVAZO.DualValueEntryCollection(Of PropertyInfo, Object)
            For Each oi As PropertyInfo In Obj.GetType.GetProperties(BF)
                If Not oi.CanRead OrElse oi.GetIndexParameters().Length > 0 Then Continue For
                BB.添加或设置(oi.Name, oi, oi.GetValue(Obj, Nothing))
            Next
            Return BB
        End Function
        ''' <summary>
        ''' Works on a Type rather than an instance, so it collects field names only and reads no
        ''' values.
        ''' </summary>
        <Extension> Public Function 获取所有字段(Obj As Type, Optional ByVal 包含非公开 As Boolean = False) As List(Of String)
            Dim BF As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.FlattenHierarchy Or BindingFlags.IgnoreCase Or BindingFlags.SetField Or BindingFlags.SetProperty
            If Not 包含非公开 Then BF = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public
            Dim BB As New List(Of String)
            For Each oi As FieldInfo In Obj.GetFields(BF)
                添加(BB, oi.Name, False)
            Next
            Return BB
        End Function
        ''' <summary>
        ''' Unlike the instance version, indexers and write-only properties are not filtered out,
        ''' because only names are collected.
        ''' </summary>
        <Extension> Public Function 获取所有属性(Obj As Type, Optional ByVal 包含非公开 As Boolean = False) As List(Of String)
            Dim BF As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.FlattenHierarchy Or BindingFlags.IgnoreCase Or BindingFlags.SetField Or BindingFlags.SetProperty
            If Not 包含非公开 Then BF = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public
            Dim BB As New List(Of String)
            For Each oi As PropertyInfo In Obj.GetProperties(BF)
                添加(BB, oi.Name, False)
            Next
            Return BB
        End Function
        <Extension> Public Function 获取属性(Of T As Class)(Obj As T, ByVal 属性名称 As String) As PropertyInfo
            ' The lookup is limited to properties, so the object is either a PropertyInfo or
            ' Nothing.
            Return CType(获取内部成员(Obj, 属性名称, 成员类型.属性), PropertyInfo)
        End Function
        ''' <summary>
        ''' Returns the first method whose lower-cased name matches; for overloads this is whichever
        ''' GetMethods lists first, so the parameter list is not chosen. There is no Try, so a
        ''' Nothing Obj or name throws.
        ''' </summary>
        <Extension> Public Function 获取方法(Of T As Class)(Obj As T, ByVal 方法名称 As String) As MethodInfo
            Const 全部标志 As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.FlattenHierarchy Or BindingFlags.IgnoreCase Or BindingFlags.SetField Or BindingFlags.SetProperty
            For Each oi As MethodInfo In Obj.GetType.GetMethods(全部标志)
                If oi.Name.ToLower = 方法名称.ToLower Then Return oi
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Returns the declared type of the field, not the runtime type of its current value.
        ''' </summary>
        <Extension> Public Function 类型(Obj As FieldInfo) As Type
            Return Obj.FieldType
        End Function
        <Extension> Public Function 取值(Obj As FieldInfo, 要从中取值的实例 As Object) As Object
            Return Obj.GetValue(要从中取值的实例)
        End Function
        <Extension> Public Function 是枚举(Obj As FieldInfo) As Boolean
            Return Obj.FieldType.IsEnum
        End Function
        <Extension> Public Function 是值(Obj As FieldInfo) As Boolean
            ' True for structs, primitives and enums alike, so an enum field is both 是枚举 and 是值.
            Return Obj.FieldType.IsValueType
        End Function
        <Extension> Public Function 是类(Obj As FieldInfo) As Boolean
            ' True for reference types such as String, arrays and delegates, and false for
            ' interfaces.
            Return Obj.FieldType.IsClass
        End Function
        <Extension> Public Function 是接口(Obj As FieldInfo) As Boolean
            Return Obj.FieldType.IsInterface
        End Function
        ''' <summary>
        ''' Checks whether the field's declared type is a public top-level type, as FieldType is
        ''' read here rather than the field's own access.
        ''' </summary>
        <Extension> Public Function 是公开的(Obj As FieldInfo) As Boolean
            Return Obj.FieldType.IsPublic
        End Function
        <Extension> Public Function 是不公开的(Obj As FieldInfo) As Boolean
            ' Also reads FieldType, so it reflects the visibility of the field's type rather than
            ' of the field.
            Return Obj.FieldType.IsNotPublic
        End Function
        <Extension> Public Function 是泛形(Obj As FieldInfo) As Boolean
            Return Obj.FieldType.IsGenericType
        End Function
        <Extension> Public Function 是指针(Obj As FieldInfo) As Boolean
            Return Obj.FieldType.IsPointer
        End Function
        <Extension> Public Function 可序列化(Obj As FieldInfo) As Boolean
            ' Reports whether the field's declared type is marked serializable, which says nothing
            ' about the field's current value.
            Return Obj.FieldType.IsSerializable
        End Function
    End Module
End Namespace
