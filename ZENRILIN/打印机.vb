Namespace ZENRILIN

    ''' <summary>
    ''' 打印机: the checksums of the device frames (追加CRC16校验/追加CRC8校验, 神扩展/神扩展.模态显示与校验.vb; CRC16校验).
    ''' Hex text is bytes as two hex digits each, separated by spaces.
    ''' </summary>
    Public Module 打印机

        ''' <summary>CRC-16, polynomial 0x1021, start 0: two bytes, high byte first (反转: low byte first)</summary>
        Public Function CRC16_1021计算(数据 As Byte(), Optional 反转 As Boolean = False) As Byte()
            Dim crc As Integer = 0
            For Each b In 数据
                crc = crc Xor (CInt(b) << 8)
                For i = 1 To 8
                    crc = If((crc And &H8000) <> 0, (crc << 1) Xor &H1021, crc << 1) And &HFFFF
                Next
            Next
            Dim r = {CByte(crc >> 8), CByte(crc And &HFF)}
            If 反转 Then Array.Reverse(r)
            Return r
        End Function

        ''' <summary>the CRC-16 of the bytes the hex text stands for, as hex text</summary>
        Public Function CRC16_1021计算(S As String, Optional 反转 As Boolean = False) As String
            Return String.Join(" ", CRC16_1021计算(字符串转字节(S), 反转).Select(Function(b) b.ToString("X2")))
        End Function

        ''' <summary>CRC-8, polynomial 0x05 (the low byte of 0x8005), start 0</summary>
        Public Function CRC8_8005(数据 As Byte()) As Byte
            Dim crc As Integer = 0
            For Each b In 数据
                crc = crc Xor b
                For i = 1 To 8
                    crc = If((crc And &H80) <> 0, (crc << 1) Xor &H5, crc << 1) And &HFF
                Next
            Next
            Return CByte(crc)
        End Function

        ''' <summary>hex text ("01 0A ff" or "010AFF") to bytes</summary>
        Public Function 字符串转字节(S As String) As Byte()
            Dim t = String.Concat(S.Where(Function(c) Uri.IsHexDigit(c)))
            Dim r(t.Length \ 2 - 1) As Byte
            For i = 0 To r.Length - 1
                r(i) = Convert.ToByte(t.Substring(i * 2, 2), 16)
            Next
            Return r
        End Function

    End Module

End Namespace
