Imports System.Runtime.InteropServices

Namespace DiskIdentity

    ''' <summary>
    ''' Classes for getting HD serial number/model number
    ''' </summary>
    Friend Class DiskIdentityReader

        ''' <summary>
        ''' Opens \\.\PHYSICALDRIVEn, checks the adapter header, sends the ATA identify command and
        ''' turns the answer into a model and serial pair. Every failure after the open closes the
        ''' handle before it throws.
        ''' </summary>
        Public Class NativeDiskMethods

            'Close handle of the opened file or physical disk
            <DllImport("kernel32.dll", EntryPoint:="CloseHandle", SetLastError:=True)> _
            Private Shared Function CloseHandle(ByVal hObject As IntPtr) As Integer
            End Function

            'Open file or physical disk with access to communicate with the OS
            <DllImport("kernel32.dll", EntryPoint:="CreateFile", SetLastError:=True)> _
            Private Shared Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As UInt32, _
                ByVal dwShareMode As UInt32, ByVal lpSecurityAttributes As IntPtr, _
                ByVal dwCreationDisposition As UInt32, ByVal dwFlagsAndAttributes As UInt32, _
                ByVal hTemplateFile As IntPtr) As IntPtr
            End Function

            'Get the version and capabilities of the disk driver
            <DllImport("kernel32.dll", EntryPoint:="DeviceIoControl")> _
            Private Shared Function DeviceIoControl(ByVal hDevice As IntPtr, ByVal dwIoControlCode As UInt32, _
                ByVal InBuffer As IntPtr, ByVal nInBufferSize As UInt32, _
                ByRef OutBuffer As StorageAdapterHeader, ByVal nOutBufferSize As UInt32, _
                ByRef pBytesReturned As UInt32, <Out()> ByVal pOverlapped As IntPtr) As Integer
            End Function

            'Send the identify command to the drive and read its answer
            <DllImport("kernel32.dll", EntryPoint:="DeviceIoControl")> _
            Private Shared Function DeviceIoControl(ByVal hDevice As IntPtr, ByVal dwIoControlCode As UInt32, _
                ByRef InBuffer As AtaPassThroughRequest, ByVal nInBufferSize As UInt32, _
                ByRef OutBuffer As AtaIdentifyResponse, ByVal nOutBufferSize As UInt32, _
                ByRef pBytesReturned As UInt32, <Out()> ByVal pOverlapped As IntPtr) As Integer
            End Function

            ''' <summary>
            ''' number is the physical drive index. Only Win32NT goes on to read the drive, and
            ''' every other platform ends in NotSupportedException.
            ''' </summary>
            Public Shared Function GetDiskIdentity(ByVal number As Byte) As DiskIdentity2
                Select Case Environment.OSVersion.Platform
                    Case PlatformID.Win32Windows
                        Throw New NotSupportedException("This utility not support this function on the Win9x plaform")
                    Case PlatformID.Win32NT
                        Return Win2KXPServer2003Vista2008(number)
                    Case PlatformID.Win32S
                        Throw New NotSupportedException("This utility not support this function on the Win9x plaform")
                    Case PlatformID.WinCE
                        Throw New NotSupportedException("This utility not support this function on the WinCe plaform")
                    Case Else
                        Throw New NotSupportedException("This utility not support this function on other plaform")
                End Select
            End Function

            ''' <summary>
            ''' The steps must run in order: open, read the adapter header, check its flags, then
            ''' send identify.
            ''' </summary>
            Private Shared Function Win2KXPServer2003Vista2008(ByVal number As Byte) As DiskIdentity2
                'Declare variable
                Dim intBytesReturned As UInt32 = 0
                ' CreateFile reports failure as -1, so both zero and -1 are rejected. The handle
                ' must be closed on every exit path.
                Dim pHandle As IntPtr
                ' Filled by the first DeviceIoControl. Bit 1 of AdapterFlags must be set or
                ' "Access denied" is thrown.
                Dim sddHeader As New StorageAdapterHeader
                Dim Query As New AtaPassThroughRequest
                ' Receives a size, the register block and then the 512-byte identify block.
                Dim Desc As New AtaIdentifyResponse

                'Open physical disk
                pHandle = CreateFile(String.Format("\\.\PHYSICALDRIVE{0}", number), &HC0000000UI, 3, IntPtr.Zero, 3, 0, IntPtr.Zero)

                'Failed to read physical disk
                If pHandle = IntPtr.Zero OrElse pHandle = New IntPtr(-1) Then Throw New Exception("Unable to access the physical drive")

                'Read the driver version and capabilities
                If DeviceIoControl(pHandle, _
                                     &H74080UI, _
                                     IntPtr.Zero, _
                                     0, _
                                     sddHeader, _
                                     CUInt(Marshal.SizeOf(sddHeader)), _
                                     intBytesReturned, _
                                     IntPtr.Zero) = 0 Then
                    'Close the physical disk handle of if failed to read
                    CloseHandle(pHandle)

                    'Throw an exception contains the error message
                    Throw New Exception(String.Format("Unable to read PhysicalDrive {0} information", number + 1))
                End If

                'User Has No Permission
                If (sddHeader.AdapterFlags And 1UL) = 0 Then
                    'Close the physical disk handle of if failed to read
                    CloseHandle(pHandle)
                    'Throw an exception contains the error message
                    Throw New Exception("Access denied")
                End If

                'Select the master or the slave device
                If (number And 1) <> 0 Then
                    ' &HB0 and &HA0 differ only in bit 4 (&H10), which picks the second device on
                    ' the channel for odd drive numbers.
                    Query.TaskFile.DeviceHead = &HB0
                Else
                    Query.TaskFile.DeviceHead = &HA0
                End If

                ' The device map held in Alignment marks ATAPI drives in its high nibble: drive 0
                ' tests &H10, 1 tests &H20 up to 3 testing &H80. For drives 4 through 31 no bit of
                ' the map is tested, so this check never fails.
                If (sddHeader.Alignment And (16 << number)) <> 0 Then
                    'Close the physical disk handle of if failed to read
                    CloseHandle(pHandle)
                    'Throw an exception contains the error message
                    Throw New Exception(String.Format("Unable to read PhysicalDrive {0} information", number + 1))
                End If

                'Set the identify command's parameters
                Query.TaskFile.Command = &HEC
                ' Carries the same index that was used in the PHYSICALDRIVE name.
                Query.DriveNumber = number
                Query.TaskFile.SectorCount = 1
                Query.TaskFile.SectorNumber = 1
                ' Matches the 512 bytes reserved by IdentifyDeviceData.
                Query.Length = 512

                'Get the device identity
                If DeviceIoControl(pHandle, _
                                     &H7C088UI, _
                                     Query, _
                                     CUInt(Marshal.SizeOf(Query)), _
                                     Desc, _
                                     CUInt(Marshal.SizeOf(Desc)), _
                                     intBytesReturned, _
                                     IntPtr.Zero) = 0 Then
                    'Close the physical disk handle of if failed to read
                    CloseHandle(pHandle)
                    'Throw an exception contains the error message
                    Throw New Exception(String.Format("Unable to read PhysicalDrive {0} information", number + 1))
                End If

                'Close the physical disk after reading
                CloseHandle(pHandle)

                ' Only the identify block is used. Size and Registers from the answer are ignored.
                Return ToDiskIdentity(Desc.Identity)
            End Function

            ''' <summary>
            ''' The byte arrays are swapped in place. FirmwareRevision is swapped but not returned.
            ''' Trim only drops whitespace, so NUL bytes stay in the strings.
            ''' </summary>
            Private Shared Function ToDiskIdentity(ByVal data As IdentifyDeviceData) As DiskIdentity2
                Dim result As DiskIdentity2
                result = New DiskIdentity2

                ' Example: the drive sends "ABCD" as the bytes "BADC", and the swap restores
                ' "ABCD".
                SwapBytes(data.ModelNumber)
                result.Model = System.Text.Encoding.ASCII.GetString(data.ModelNumber).Trim()
                SwapBytes(data.FirmwareRevision)
                SwapBytes(data.SerialNumber)
                result.Serial = System.Text.Encoding.ASCII.GetString(data.SerialNumber).Trim()

                Return result
            End Function

            'The drive returns its strings as words with the bytes swapped
            Private Shared Sub SwapBytes(ByVal bytes As Byte())
                Dim start As Integer = 0

                ' The array length must be even, or the last pair reads past the end. The arrays
                ' passed here are 40, 8 and 20 bytes.
                For index As Integer = start To bytes.Length - 1 Step 2
                    Dim temp As Byte
                    temp = bytes(index)
                    bytes(index) = bytes(index + 1)
                    bytes(index + 1) = temp
                Next
            End Sub

        End Class

        ''' <summary>
        ''' Pack 1 keeps the layout byte for byte: 4 + 8 + 1 + 3 + 16 + 1 = 33 bytes, which is what
        ''' Marshal.SizeOf passes as the input size.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)> _
        Friend Structure AtaPassThroughRequest
            Public Length As UInt32
            Public TaskFile As AtaTaskFile
            Public DriveNumber As Byte
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Public ReservedBytes As Byte()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Public ReservedDwords As UInt32()
            Public DataDirection As Byte
        End Structure

        ''' <summary>
        ''' 4 + 12 (registers) + 512 (identity) = 528 bytes, passed as the output buffer size.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)> _
        Friend Structure AtaIdentifyResponse
            Public Size As UInt32
            Public Registers As AtaRegisters
            Public Identity As IdentifyDeviceData
        End Structure

        ''' <summary>
        ''' The declared fields end at byte 256, and Size:=512 pads the structure to the full
        ''' identify block. Field order fixes the byte offsets used below.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=512)> _
        Friend Structure IdentifyDeviceData
            Public GeneralConfig As UInt16
            Public Cylinders As UInt16
            Public ReservedWord2 As UInt16
            Public Heads As UInt16
            Public Obsolete1 As UInt16
            Public Obsolete2 As UInt16
            Public Sectors As UInt16
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Public VendorWords As UInt16()
            ''' <summary>
            ''' Bytes 20 to 39 (word 10).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
            Public SerialNumber As Byte()
            Public BufferType As UInt16
            Public EccBytes As UInt16
            Public ReservedWord3 As UInt16
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Public FirmwareRevision As Byte()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Public ModelNumber As Byte()
            Public MaxMultiple As UInt16
            Public Capabilities As UInt16
            Public Capabilities2 As UInt16
            Public PioTiming As UInt16
            Public DmaTiming As UInt16
            Public FieldValidity As UInt16
            Public CurrentCylinders As UInt16
            Public CurrentHeads As UInt16
            Public CurrentSectors As UInt16
            Public MultiwordDmaMode As UInt16
            Public CurrentCapacity As UInt32
            Public MultiSectorSetting As UInt16
            Public TotalSectors As UInt32
            Public DmaMode As UInt16
            Public AdvancedPio As UInt16
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)> _
            Public ReservedTail As Byte()
        End Structure

        ''' <summary>
        ''' Holds the trimmed model and serial strings. Serializable lets the result be stored or
        ''' passed on.
        ''' </summary>
        <Serializable()> _
        Public Structure DiskIdentity2
            Public Model As String
            Public Serial As String
        End Structure

        ''' <summary>
        ''' 1 + 1 + 2 + 8 = 12 bytes with Pack 1.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)> _
        Friend Structure AtaRegisters
            Public DeviceType As Byte
            Public Status As Byte
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Public SpareBytes As Byte()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Public SpareDwords As UInt32()
        End Structure

        ''' <summary>
        ''' 1 + 1 + 1 + 1 + 4 + 16 = 24 bytes. Bit 1 of AdapterFlags and bits &amp;H10 up to
        ''' &amp;H80 of Alignment are tested.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)> _
        Friend Structure StorageAdapterHeader
            Public Version As Byte
            Public Revision As Byte
            Public MaxTransferLength As Byte
            Public Alignment As Byte
            Public AdapterFlags As UInt32
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Public HeaderPadding As UInt32()
        End Structure

        ''' <summary>
        ''' Eight bytes whose order is the register order sent to the drive. Do not reorder them.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)> _
        Friend Structure AtaTaskFile
            Public Features As Byte
            Public SectorCount As Byte
            Public SectorNumber As Byte
            Public CylinderLow As Byte
            Public CylinderHigh As Byte
            Public DeviceHead As Byte
            Public Command As Byte
            Public Reserved As Byte
        End Structure

    End Class
End Namespace
