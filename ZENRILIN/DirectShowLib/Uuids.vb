' Groups fixed DirectShow identifiers into three holder classes: time-format GUIDs, property page
' class identifiers and BDA topology node category GUIDs. Each class exposes Shared ReadOnly Guid
' fields, which are parsed from string literals by the Guid constructor when the class is first
' used. A private constructor stops instances from being made. Callers read the fields directly
' and compare them with other Guid values, so nothing changes after initialization and no call
' order is needed.
Imports DirectShowLib
Imports System.Runtime.InteropServices

Namespace DirectShowLib
    ''' <summary>
    ''' Time format identifiers held as Guid values. Guid is a structure, so comparing against these
    ''' fields checks the 16 bytes by value, and every read hands back a copy the caller cannot use
    ''' to change the shared field.
    ''' </summary>
    Public NotInheritable Class TimeFormat
        ' System.Guid representing NULL time format
        Public Shared ReadOnly None As Guid = New Guid("{00000000-0000-0000-0000-000000000000}")
        ' System.Guid representing Frame time format
        Public Shared ReadOnly Frame As Guid = New Guid("{7b785570-8c82-11cf-bc0c-00aa00ac74f6}")
        ' System.Guid representing Byte time format
        Public Shared ReadOnly [Byte] As Guid = New Guid("{7b785571-8c82-11cf-bc0c-00aa00ac74f6}")
        ' System.Guid representing Sample time format
        Public Shared ReadOnly Sample As Guid = New Guid("{7b785572-8c82-11cf-bc0c-00aa00ac74f6}")
        ' System.Guid representing Field time format
        Public Shared ReadOnly Field As Guid = New Guid("{7b785573-8c82-11cf-bc0c-00aa00ac74f6}")
        ' System.Guid representing MPEG2 Media Time format
        Public Shared ReadOnly MediaTime As Guid = New Guid("{7b785574-8c82-11cf-bc0c-00aa00ac74f6}")

        ''' <summary>
        ''' This empty private constructor keeps the class a pure holder of constants, since Visual
        ''' Basic would otherwise supply a public default constructor.
        ''' </summary>
        Private Sub New()
        End Sub
    End Class 'TimeFormat

    ''' <summary>
    ''' Class identifiers of property pages, grouped by the section comments below. The fields are
    ''' only identifiers, and nothing here creates or shows a page.
    ''' </summary>
    Public NotInheritable Class PropertyPages
        ' PropertyPages Clsids
        Public Shared ReadOnly CrossbarFilterPropertyPage As Guid = New Guid("{e23e6a8e-2d9e-11d1-a4ef-00a0c9551f45}")
        Public Shared ReadOnly AudioInputMixer As Guid = New Guid("{be545b40-13ed-11d2-8c7b-0060b0578d4c}")
        ''' <summary>
        ''' Fields in this block are independent, so adding or reordering one changes no other
        ''' value.
        ''' </summary>
        Public Shared ReadOnly AudioProperties As Guid = New Guid("{107d0400-dc0e-11ce-83f5-00aa00a3f30e}")
        Public Shared ReadOnly AudioRendererAdvancedProperties As Guid = New Guid("{efa8b960-047f-11d2-893c-0060b0578d4c}")
        Public Shared ReadOnly AviMux As Guid = New Guid("{e3405020-8d73-11cf-85f5-00aa00a3f30e}")
        Public Shared ReadOnly AviMux1 As Guid = New Guid("{db74c2d0-ada0-11cf-85f5-00aa00a3f30e}")
        Public Shared ReadOnly DVDec As Guid = New Guid("{2eda08e0-c1fb-11d2-aa8a-00a0c928a760}")
        Public Shared ReadOnly DVEnc As Guid = New Guid("{00615a00-c42c-11d2-aa8a-00a0c928a760}")
        Public Shared ReadOnly Modex As Guid = New Guid("{77900be0-64e7-11cf-92c1-008029e6ee4e}")
        Public Shared ReadOnly Capture As Guid = New Guid("{aa986401-3b07-11d0-aef9-0060081841de}")
        Public Shared ReadOnly WstDecoder As Guid = New Guid("{d0033c80-4e46-11cf-81b7-00aa0061e82b}") ' Wst (Teletext) Decoder property page 
        Public Shared ReadOnly DVMux As Guid = New Guid("{00615a80-c42c-11d2-aa8a-00a0c928a760}")

        ' Related to Video class
        Public Shared ReadOnly VideoProcAmpPropertyPage As Guid = New Guid("{db142661-30f3-11d0-a18c-00a0c9118956}")
        ''' <summary>
        ''' Grouped with the video-related pages, but it is an ordinary Guid field like the rest of
        ''' this block.
        ''' </summary>
        Public Shared ReadOnly CameraControlPropertyPage As Guid = New Guid("{6025a8d3-0e1b-11d2-a8d6-00a0c9441eae}")
        Public Shared ReadOnly AnalogVideoDecoderPropertyPage As Guid = New Guid("{c0d0a720-30f3-11d0-a18c-00a0c9118956}")
        Public Shared ReadOnly VideoStreamConfigPropertyPage As Guid = New Guid("{c0d0a721-30f3-11d0-a18c-00a0c9118956}")

        ' Related to BDA code
        Public Shared ReadOnly ATSCNetworkPropertyPage As Guid = New Guid("{71985F6B-1CA1-11d3-9CC8-00C04F7971E0}") 'atsctuner.dll
        Public Shared ReadOnly TVTunerFilterPropertyPage As Guid = New Guid("{FC8D0FA2-8109-11d2-AA7E-00C04F8EEDBD}") 'bdatuningmodel.dll
        Public Shared ReadOnly TVAudioFilterPropertyPage As Guid = New Guid("{B5612370-4FAC-11D2-885D-006008C3E8A7}") 'BDASup.ax

        ''' <summary>
        ''' Same private-constructor rule as in TimeFormat, applied to the property page
        ''' identifiers.
        ''' </summary>
        Private Sub New()
        End Sub
    End Class 'PropertyPages

    ''' <summary>
    ''' BDA topology node category identifiers, read-only and shared across all callers.
    ''' </summary>
    Public NotInheritable Class BDANodeCategory
        ' BDA topology node categories
        Public Shared ReadOnly RFTuner As Guid = New Guid("{71985F48-1CA1-11D3-9CC8-00C04F7971E0}")
        Public Shared ReadOnly QAMDemodulator As Guid = New Guid("{F5137851-B49B-11D2-AB8B-0000F87A6738}")
        Public Shared ReadOnly QPSKDemodulator As Guid = New Guid("{86D979C8-A211-11D2-AB8B-0000F87A6738}")
        Public Shared ReadOnly EightVSBDemodulator As Guid = New Guid("{330AEFDA-215A-11D3-9CC2-00C04F7971E0}")
        Public Shared ReadOnly COFDMDemodulator As Guid = New Guid("{36FBD4C6-049D-11D3-875D-00A0C94FC9C0}")
        Public Shared ReadOnly OpenCablePod As Guid = New Guid("{DCD11A1A-AF62-11D3-A897-00C04F8EEDB8}")
        Public Shared ReadOnly CommonCAPod As Guid = New Guid("{EE805016-AFAE-11D3-A897-00C04F8EEDB8}")
        Public Shared ReadOnly PidFilter As Guid = New Guid("{D993A3F3-B0BC-4D89-A083-9D7E0CAD0B9C}")
        ''' <summary>
        ''' The Guid string constructor accepts mixed-case hex digits, as in this literal, so the
        ''' letter case in these strings never changes the resulting value.
        ''' </summary>
        Public Shared ReadOnly IPSink As Guid = New Guid("{E2507EBB-BE38-4ecf-A8D1-409AE48B1561}")

        ''' <summary>
        ''' Prevents instantiation so that the categories can only be reached as shared fields.
        ''' </summary>
        Private Sub New()
        End Sub
    End Class 'BDANodeCategory

End Namespace
