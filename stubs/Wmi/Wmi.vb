' Stand-in for Windows Management Instrumentation (WMI), a Windows host service that Mono does not serve.
' The program's own GetObject("winmgmts:...") calls reach this module (it is compiled into the program, so it
' comes before Microsoft.VisualBasic.Interaction.GetObject); ExecQuery answers from this machine.
Imports System.Net.NetworkInformation
Imports System.Text.RegularExpressions

Public Module WmiHost
    Public Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
        If PathName IsNot Nothing AndAlso PathName.StartsWith("winmgmts:", StringComparison.OrdinalIgnoreCase) Then Return New WmiServices()
        Return Interaction.GetObject(PathName, [Class])
    End Function
End Module

''' <summary>The SWbemServices object of a "winmgmts:" moniker.</summary>
Public Class WmiServices
    ''' <summary>
    ''' Only the class after FROM is read: the selected columns and any WHERE on Win32_Processor or
    ''' Win32_NetworkAdapterConfiguration are ignored, and any other class throws
    ''' NotSupportedException, while WMI serves many classes and filters by the WHERE clause.
    ''' </summary>
    Public Function ExecQuery(query As String) As Object
        Dim m = Regex.Match(query, "\bfrom\s+(\w+)", RegexOptions.IgnoreCase)
        Select Case m.Groups(1).Value.ToLowerInvariant()
            Case "win32_processor" : Return Processors()
            Case "win32_networkadapterconfiguration" : Return Adapters()
            Case "cim_datafile" : Return DataFiles(query)
        End Select
        Throw New NotSupportedException("WMI query not served: " & query)
    End Function

    Private Shared Function Processors() As List(Of Object)
        Dim list As New List(Of Object)
        For Each block In IO.File.ReadAllText("/proc/cpuinfo").Split({vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim f As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each line In block.Split(ChrW(10))
                Dim i = line.IndexOf(":"c)
                If i > 0 Then f(line.Substring(0, i).Trim()) = line.Substring(i + 1).Trim()
            Next
            If Not f.ContainsKey("processor") Then Continue For
            ' One object per /proc/cpuinfo block, that is per logical processor, where WMI gives
            ' one Win32_Processor instance per processor socket.
            list.Add(New Win32_Processor With {.DeviceID = "CPU" & f("processor"), .ProcessorId = ProcessorId(f)})
        Next
        Return list
    End Function

    ''' <summary>EDX and EAX of CPUID leaf 1 (x86), or the main ID register (Arm), as 16 hex digits.</summary>
    Private Shared Function ProcessorId(f As Dictionary(Of String, String)) As String
        If f.ContainsKey("cpu family") Then
            Dim family = CInt(f("cpu family")), model = CInt(f("model")), stepping = CInt(f("stepping"))
            Dim baseFamily = Math.Min(family, 15), baseModel = model And 15
            Dim eax As Long = stepping Or (baseModel << 4) Or (baseFamily << 8) Or ((model >> 4) << 16) Or ((family - baseFamily) << 20)
            Dim bits = {"fpu", "vme", "de", "pse", "tsc", "msr", "pae", "mce", "cx8", "apic", "", "sep", "mtrr", "pge", "mca", "cmov",
                        "pat", "pse36", "pn", "clflush", "", "dts", "acpi", "mmx", "fxsr", "sse", "sse2", "ss", "ht", "tm", "ia64", "pbe"}
            Dim flags As New HashSet(Of String)(If(f.ContainsKey("flags"), f("flags"), "").Split(" "c))
            Dim edx As Long = 0
            For b = 0 To 31
                If flags.Contains(bits(b)) Then edx = edx Or (1L << b)
            Next
            Return edx.ToString("X8") & eax.ToString("X8")
        End If
        Dim midr As Long = (Field(f, "CPU implementer") << 24) Or (Field(f, "CPU variant") << 20) Or (Field(f, "CPU architecture") << 16) Or (Field(f, "CPU part") << 4) Or Field(f, "CPU revision")
        Return midr.ToString("X16")
    End Function

    Private Shared Function Field(f As Dictionary(Of String, String), name As String) As Long
        Dim v As String = Nothing
        If Not f.TryGetValue(name, v) Then Return 0
        Return If(v.StartsWith("0x"), Convert.ToInt64(v.Substring(2), 16), CLng(Val(v)))
    End Function

    ''' <summary>The files of this machine's fixed disks whose FileName and Extension fit the WHERE clause (a = 'v' and ...,
    ''' no case); other file systems mounted inside a disk are not entered. The disks are those of DriveInfo.GetDrives,
    ''' or the folders the setting WMI_DATAFILE_ROOTS lists (separated by the path separator).</summary>
    Private Shared Function DataFiles(query As String) As List(Of Object)
        Dim where As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        ' Each name = 'value' pair counts as a condition that must hold, so OR acts as AND and
        ' other operators such as LIKE are dropped, unlike WQL.
        For Each c As Match In Regex.Matches(query, "(\w+)\s*=\s*'((?:\\.|[^'\\])*)'")
            where(c.Groups(1).Value) = Regex.Replace(c.Groups(2).Value, "\\(.)", "$1")
        Next
        Dim setting = Environment.GetEnvironmentVariable("WMI_DATAFILE_ROOTS")
        Dim roots = If(String.IsNullOrEmpty(setting), IO.DriveInfo.GetDrives().Where(Function(d) d.DriveType = IO.DriveType.Fixed).Select(Function(d) d.RootDirectory.FullName).ToArray(), setting.Split(IO.Path.PathSeparator))
        Dim mounts As New HashSet(Of String)
        If IO.File.Exists("/proc/mounts") Then mounts.UnionWith(IO.File.ReadAllLines("/proc/mounts").Select(Function(l) l.Split(" "c)(1).Replace("\040", " ")))
        mounts.ExceptWith(roots)
        Dim list As New List(Of Object)
        Dim pending As New Stack(Of String)(roots)
        While pending.Count > 0
            Dim dir = pending.Pop()
            Try
                For Each f In IO.Directory.EnumerateFiles(dir)
                    Dim file As New CIM_DataFile With {.Name = f, .FileName = IO.Path.GetFileNameWithoutExtension(f), .Extension = IO.Path.GetExtension(f).TrimStart("."c)}
                    If where.All(Function(w) String.Equals(CStr(CallByName(file, w.Key, CallType.Get)), w.Value, StringComparison.OrdinalIgnoreCase)) Then list.Add(file)
                Next
                For Each d In IO.Directory.EnumerateDirectories(dir)
                    If Not mounts.Contains(d) AndAlso (IO.File.GetAttributes(d) And IO.FileAttributes.ReparsePoint) = 0 Then pending.Push(d)
                Next
            Catch ex As Exception When TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is IO.IOException
            End Try
        End While
        Return list
    End Function

    Private Shared Function Adapters() As List(Of Object)
        Dim list As New List(Of Object)
        For Each nic In NetworkInterface.GetAllNetworkInterfaces()
            If nic.NetworkInterfaceType = NetworkInterfaceType.Loopback OrElse nic.OperationalStatus <> OperationalStatus.Up Then Continue For
            Dim addresses = nic.GetIPProperties().UnicastAddresses.OrderBy(Function(a) a.Address.AddressFamily).Select(Function(a) a.Address.ToString()).ToArray()
            If addresses.Length > 0 Then list.Add(New Win32_NetworkAdapterConfiguration With {.Description = nic.Description, .IPEnabled = True, .IPAddress = addresses})
        Next
        Return list
    End Function
End Class

''' <summary>
''' Holds two of WMI's many Win32_Processor properties; a late-bound read of another, such as Name,
''' throws here.
''' </summary>
Public Class Win32_Processor
    Public Property DeviceID As String
    Public Property ProcessorId As String
End Class

Public Class Win32_NetworkAdapterConfiguration
    Public Property Description As String
    Public Property IPEnabled As Boolean
    Public Property IPAddress As String()
End Class

Public Class CIM_DataFile
    Public Property Name As String
    Public Property FileName As String
    Public Property Extension As String
End Class
