' Reads and writes the Windows App Paths registry key under HKEY_LOCAL_MACHINE, where each subkey
' name identifies a program and the subkey's default value holds its file path. 程序路径 wraps one
' such subkey, keeping the name in _programName and a cached copy of the path in _filePath. 全局程序路径
' keeps one shared list of these wrappers, filled lazily by Load from the subkey names. Lookups
' and additions go through that list, while writes and deletions go straight to the registry.
' Every registry failure in the setter, Save and both 删除 methods is caught and ignored.
Imports Microsoft.Win32

Namespace ZENRILIN
    Partial Public Class 系统信息

        ''' <summary>
        '''     表示一个应用程序的路径.
        ''' </summary>
        Partial Public NotInheritable Class 程序路径
            Friend _programName As String
            ''' <summary>
            '''     文件路径.
            ''' </summary>
            Friend _filePath As String

            ''' <summary>
            '''     获取或设置文件路径.
            ''' </summary>
            Public Property 文件路径 As String
                Get
                    Return _filePath
                End Get
                Set(value As String)
                    ' The parent key is opened for writing, so without write access to
                    ' HKEY_LOCAL_MACHINE the call throws and the catch leaves _filePath unchanged.
                    Dim KeyName As String = _programName
                    Try
                        Dim AppPathsKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\App Paths\", RegistryKeyPermissionCheck.ReadWriteSubTree)
                        ' OpenSubKey returns Nothing for a missing subkey, so the setter only
                        ' updates programs already registered, unlike Save, which creates the
                        ' subkey.
                        Dim AppKey As RegistryKey = AppPathsKey.OpenSubKey(KeyName, RegistryKeyPermissionCheck.ReadWriteSubTree)
                        AppPathsKey.Close()
                        If AppKey IsNot Nothing Then
                            ' An empty value name addresses the key's default value, which is
                            ' where the path is stored.
                            AppKey.SetValue("", value)
                            AppKey.Close()
                            ' The cache is updated only after the registry write returns, so a
                            ' failed write leaves the old path in place.
                            _filePath = value
                        End If
                    Catch ex As Exception
                    End Try
                End Set
            End Property

            Friend Sub Save()
                Try
                    Dim AppPathsKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\App Paths\", RegistryKeyPermissionCheck.ReadWriteSubTree)
                    ' CreateSubKey opens the subkey if it exists and creates it otherwise, so 添加
                    ' can register a new program through this call.
                    Dim AppKey As RegistryKey = AppPathsKey.CreateSubKey(_programName, RegistryKeyPermissionCheck.ReadWriteSubTree)
                    AppPathsKey.Close()
                    AppKey.SetValue("", _filePath)
                    AppKey.Close()
                Catch ex As Exception
                End Try
            End Sub

            ''' <summary>
            '''     删除这个路径.
            ''' </summary>
            Public Sub 删除()
                Try
                    Using AppPathsKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\App Paths\", RegistryKeyPermissionCheck.ReadWriteSubTree)
                        ' Existence is checked first because DeleteSubKeyTree throws on a missing
                        ' subkey.
                        Dim AppKey As RegistryKey = AppPathsKey.OpenSubKey(_programName, RegistryKeyPermissionCheck.ReadWriteSubTree)
                        If AppKey IsNot Nothing Then
                            AppKey.Close()
                            ' Only the registry changes, so a list already loaded by 全局程序路径 keeps
                            ' this entry until 重新载入 runs.
                            AppPathsKey.DeleteSubKeyTree(_programName)
                        End If
                    End Using
                Catch ex As Exception
                End Try
            End Sub

            ''' <summary>
            ''' Has no Try block, so exceptions reach the caller, which is Load in this file. If the
            ''' subkey is missing, _filePath keeps its previous value.
            ''' </summary>
            Friend Sub LoadFromRegistry()
                Dim AppPathsKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\App Paths\")
                Dim AppKey As RegistryKey = AppPathsKey.OpenSubKey(_programName)
                AppPathsKey.Close()
                If AppKey IsNot Nothing Then
                    _filePath = CStr(AppKey.GetValue(""))
                    AppKey.Close()
                End If
            End Sub
        End Class

        ''' <summary>
        '''     表示应用程序的全局路径集合.
        ''' </summary>
        Partial Public NotInheritable Class 全局程序路径
            Implements ICollection(Of 程序路径)

            ''' <summary>
            ''' Shared state, so every instance and every shared member work on the same cached
            ''' list.
            ''' </summary>
            Private Shared _entries As List(Of 程序路径)
            Private Shared _isLoaded As Boolean

            Shared Sub New()
                _entries = New List(Of 程序路径)
                _isLoaded = False
            End Sub

            ''' <summary>
            '''     重新载入.
            ''' </summary>
            Public Shared Sub 重新载入()
                Load()
            End Sub

            ''' <summary>
            ''' Creating an instance reloads the shared list, replacing whatever earlier calls
            ''' cached.
            ''' </summary>
            Public Sub New(Ob As Object)
                Load()
            End Sub

            Private Shared Sub Load()
                Try
                    ' Cleared first, so a failure partway through leaves only the entries read
                    ' before it.
                    _entries.Clear()
                    Dim AppPathsKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\App Paths\")
                    ' Returning here skips the flag set after the Try block, so _isLoaded stays
                    ' False and the next access tries loading again.
                    If AppPathsKey Is Nothing Then Return
                    Dim keyNames() As String = AppPathsKey.GetSubKeyNames()
                    AppPathsKey.Close()
                    For Each keyName As String In keyNames
                        Dim App As 程序路径 = New 程序路径
                        App._programName = keyName
                        App.LoadFromRegistry()
                        _entries.Add(App)
                    Next
                Catch ex As Exception
                End Try
                ' Reached after a caught exception too, so a partial list counts as loaded until
                ' 重新载入 runs.
                _isLoaded = True
            End Sub

            ''' <summary>
            '''     获取一个程序.
            ''' </summary>
            ''' <param name="程序名称">程序的文件名称或标识.</param>
            ''' <value>程序路径</value>
            ''' <returns>程序路径</returns>
            Public Shared ReadOnly Property 程序(程序名称 As String) As 程序路径
                Get
                    If Not _isLoaded Then
                        Load()
                    End If
                    Dim Name As String = 程序名称
                    If Not Name.ToLower().Contains("\") Then Name = String.Concat("", Name)
                    ' Matching ignores case. For example, "Notepad.EXE" and a key named
                    ' "notepad.exe" both become "notepad.exe" and match. The first match is
                    ' returned, or Nothing if there is none.
                    Name = Name.ToLower()
                    For Each AP As 程序路径 In _entries
                        If AP._programName.ToLower() = Name Then Return AP
                    Next
                    Return Nothing
                End Get
            End Property

            ''' <summary>
            '''     应用程序路径的数量.
            ''' </summary>
            ''' <value>可以用于确定集合的大小.</value>
            ''' <returns>集合中的程序路径数.</returns>
            Public ReadOnly Property Count As Integer Implements ICollection(Of 程序路径).Count
                Get
                    If Not _isLoaded Then
                        Load()
                    End If
                    Return _entries.Count
                End Get
            End Property

            ''' <summary>
            '''     只读.
            ''' </summary>
            ''' <value>永远返回 True.</value>
            ''' <returns>永远返回 True.</returns>
            Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of 程序路径).IsReadOnly
                Get
                    If Not _isLoaded Then
                        Load()
                    End If
                    Return True
                End Get
            End Property

            ''' <summary>
            '''     添加一个新的路径到全局路径集合中.
            ''' </summary>
            ''' <param name="程序名称">程序的文件标识或名称.</param>
            ''' <param name="文件路径">程序的文件路径.</param>
            Public Shared Sub 添加(程序名称 As String, 文件路径 As String)
                If Not _isLoaded Then
                    Load()
                End If
                Dim Name As String = 程序名称
                If Not Name.ToLower().Contains("\") Then Name = String.Concat("", Name)
                For Each ap As 程序路径 In _entries
                    ' An existing entry is found without regard to case and updated through the
                    ' property setter, which writes to the registry first.
                    If ap._programName.ToLower() = Name.ToLower() Then
                        ap.文件路径 = 文件路径
                        Return
                    End If
                Next
                Dim AppPath As New 程序路径
                ' A new entry keeps the caller's casing as its subkey name.
                AppPath._programName = Name
                AppPath._filePath = 文件路径
                AppPath.Save()
                ' Save swallows its own errors, so the entry is cached whether or not the registry
                ' write succeeded.
                _entries.Add(AppPath)
            End Sub

            ''' <summary>
            '''     移除一个现有的路径.
            ''' </summary>
            ''' <param name="程序名称">程序的标识或名称.</param>
            Public Shared Sub 删除(程序名称 As String)
                Try
                    Dim AppPathsKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\App Paths\", RegistryKeyPermissionCheck.ReadWriteSubTree)
                    ' DeleteSubKeyTree throws for an unknown name, and that is caught. The shared
                    ' list is not updated here, so a later 重新载入 is needed to drop the entry.
                    AppPathsKey.DeleteSubKeyTree(程序名称)
                    AppPathsKey.Close()
                Catch ex As Exception
                End Try
            End Sub
        End Class
    End Class
End Namespace
