' Stand-in for DirectShowLib (the DirectShow .NET library): its GUID tables, enums, media-type structures and the
' DsGuid, DsError, DsUtils and DsROTEntry helpers, with the members the program uses. Layouts match the native
' DirectShow structures, because the program reads them from unmanaged memory.

''' <summary>A GUID argument that may be left out (Nothing means "any").</summary>
Public Class DsGuid
    Private ReadOnly guid As Guid

    Public Sub New(ByVal g As Guid)
        guid = g
    End Sub

    Public Shared Widening Operator CType(ByVal g As Guid) As DsGuid
        Return New DsGuid(g)
    End Operator

    Friend ReadOnly Property Value As Guid
        Get
            Return guid
        End Get
    End Property

    ''' <summary>True when the argument was left out or names this GUID.</summary>
    Friend Shared Function Matches(ByVal wanted As DsGuid, ByVal actual As Guid) As Boolean
        Return wanted Is Nothing OrElse wanted.Value = actual
    End Function
End Class

Public NotInheritable Class FilterCategory
    Private Sub New()
    End Sub
    Public Shared ReadOnly VideoInputDevice As Guid = New Guid("860BB310-5D01-11d0-BD3B-00A0C911CE86")
    Public Shared ReadOnly AudioInputDevice As Guid = New Guid("33D9A762-90C8-11d0-BD43-00A0C911CE86")
    Public Shared ReadOnly AudioRendererCategory As Guid = New Guid("E0F158E1-CB04-11d0-BD4E-00A0C911CE86")
    Public Shared ReadOnly LegacyAmFilterCategory As Guid = New Guid("083863F1-70DE-11d0-BD40-00A0C911CE86")
End Class

Public NotInheritable Class PinCategory
    Private Sub New()
    End Sub
    Public Shared ReadOnly Capture As Guid = New Guid("fb6c4281-0353-11d1-905f-0000c0cc16ba")
    Public Shared ReadOnly Preview As Guid = New Guid("fb6c4282-0353-11d1-905f-0000c0cc16ba")
End Class

Public NotInheritable Class MediaType
    Private Sub New()
    End Sub
    Public Shared ReadOnly Video As Guid = New Guid("73646976-0000-0010-8000-00AA00389B71")
    Public Shared ReadOnly Audio As Guid = New Guid("73647561-0000-0010-8000-00AA00389B71")
End Class

Public NotInheritable Class MediaSubType
    Private Sub New()
    End Sub
    Public Shared ReadOnly YUY2 As Guid = New Guid("32595559-0000-0010-8000-00AA00389B71")
    Public Shared ReadOnly MJPG As Guid = New Guid("47504A4D-0000-0010-8000-00AA00389B71")
    Public Shared ReadOnly Asf As Guid = New Guid("3DB80F90-9412-11d1-ADED-0000F8754B99")
End Class

Public NotInheritable Class FormatType
    Private Sub New()
    End Sub
    Public Shared ReadOnly VideoInfo As Guid = New Guid("05589f80-c356-11ce-bf01-00aa0055595a")
End Class

Public Enum PinDirection
    Input = 0
    Output = 1
End Enum

Public Enum OABool
    [False] = 0
    [True] = -1
End Enum

<Flags()>
Public Enum WindowStyle
    ClipChildren = &H2000000
    ClipSiblings = &H4000000
    Child = &H40000000
End Enum

Public Enum EventCode
    Complete = &H1
    ErrorAbort = &H3
    VideoSizeChanged = &HA
    DeviceLost = &H1F
End Enum

<Flags()>
Public Enum CDef
    None = 0
End Enum

<StructLayout(LayoutKind.Sequential)>
Public Class AMMediaType
    Public majorType As Guid
    Public subType As Guid
    <MarshalAs(UnmanagedType.Bool)> Public fixedSizeSamples As Boolean
    <MarshalAs(UnmanagedType.Bool)> Public temporalCompression As Boolean
    Public sampleSize As Integer
    Public formatType As Guid
    Public unkPtr As IntPtr
    Public formatSize As Integer
    Public formatPtr As IntPtr
End Class

<StructLayout(LayoutKind.Sequential)>
Public Class DsRect
    Public left As Integer
    Public top As Integer
    Public right As Integer
    Public bottom As Integer
End Class

<StructLayout(LayoutKind.Sequential)>
Public Class BitmapInfoHeader
    Public Size As Integer
    Public Width As Integer
    Public Height As Integer
    Public Planes As Short
    Public BitCount As Short
    Public Compression As Integer
    Public ImageSize As Integer
    Public XPelsPerMeter As Integer
    Public YPelsPerMeter As Integer
    Public ClrUsed As Integer
    Public ClrImportant As Integer
End Class

''' <summary>VIDEOINFOHEADER, 88 bytes, the format block of FormatType.VideoInfo.</summary>
<StructLayout(LayoutKind.Sequential)>
Public Class VideoInfoHeader
    Public SrcRect As New DsRect
    Public TargetRect As New DsRect
    Public BitRate As Integer
    Public BitErrorRate As Integer
    Public AvgTimePerFrame As Long
    Public BmiHeader As New BitmapInfoHeader
End Class

''' <summary>VIDEO_STREAM_CONFIG_CAPS, 128 bytes. VideoStandard is an AnalogVideoStandard value.</summary>
<StructLayout(LayoutKind.Sequential)>
Public Class VideoStreamConfigCaps
    Public guid As Guid
    Public VideoStandard As Integer
    Public InputSize As System.Drawing.Size
    Public MinCroppingSize As System.Drawing.Size
    Public MaxCroppingSize As System.Drawing.Size
    Public CropGranularityX As Integer
    Public CropGranularityY As Integer
    Public CropAlignX As Integer
    Public CropAlignY As Integer
    Public MinOutputSize As System.Drawing.Size
    Public MaxOutputSize As System.Drawing.Size
    Public OutputGranularityX As Integer
    Public OutputGranularityY As Integer
    Public StretchTapsX As Integer
    Public StretchTapsY As Integer
    Public ShrinkTapsX As Integer
    Public ShrinkTapsY As Integer
    Public MinFrameInterval As Long
    Public MaxFrameInterval As Long
    Public MinBitsPerSecond As Integer
    Public MaxBitsPerSecond As Integer
End Class

''' <summary>The HRESULTs this stand-in returns.</summary>
Friend Module HResults
    Friend Const S_OK As Integer = 0
    Friend Const S_FALSE As Integer = 1
    Friend Const E_NOTIMPL As Integer = &H80004001
    Friend Const E_NOINTERFACE As Integer = &H80004002
    Friend Const E_POINTER As Integer = &H80004003
    Friend Const E_ABORT As Integer = &H80004004
    Friend Const E_FAIL As Integer = &H80004005
    Friend Const E_UNEXPECTED As Integer = &H8000FFFF
    Friend Const E_INVALIDARG As Integer = &H80070057
    Friend Const HR_FILE_NOT_FOUND As Integer = &H80070002
    Friend Const VFW_E_INVALIDMEDIATYPE As Integer = &H80040200
    Friend Const VFW_E_ALREADY_CONNECTED As Integer = &H80040204
    Friend Const VFW_E_CANNOT_CONNECT As Integer = &H80040217
    Friend Const VFW_E_NOT_STOPPED As Integer = &H80040224
    Friend Const VFW_E_WRONG_STATE As Integer = &H80040227
    Friend Const VFW_E_NOT_IN_GRAPH As Integer = &H8004025F
End Module

Public NotInheritable Class DsError
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Only the codes listed below get their own text here, and any other code gets a generic
    ''' "Unknown error" string; DirectShowLib takes the text from quartz.dll's AMGetErrorText
    ''' instead, so it has text for many more DirectShow codes.
    ''' </summary>
    Public Shared Function GetErrorText(ByVal hr As Integer) As String
        Select Case hr
            Case S_OK : Return "No error."
            Case S_FALSE : Return "Success (S_FALSE)."
            Case E_NOTIMPL : Return "Not implemented."
            Case E_NOINTERFACE : Return "No such interface supported."
            Case E_POINTER : Return "Invalid pointer."
            Case E_ABORT : Return "Operation aborted."
            Case E_FAIL : Return "Unspecified error."
            Case E_UNEXPECTED : Return "Catastrophic failure."
            Case E_INVALIDARG : Return "The parameter is incorrect."
            Case HR_FILE_NOT_FOUND : Return "The system cannot find the file specified."
            Case VFW_E_INVALIDMEDIATYPE : Return "The specified media type is invalid."
            Case VFW_E_ALREADY_CONNECTED : Return "The operation cannot be performed because the pins are already connected."
            Case VFW_E_CANNOT_CONNECT : Return "No combination of intermediate filters could be found to make the connection."
            Case VFW_E_NOT_STOPPED : Return "The operation could not be performed because the filter is not stopped."
            Case VFW_E_WRONG_STATE : Return "The operation could not be performed because the filter is in the wrong state."
            Case VFW_E_NOT_IN_GRAPH : Return "Cannot perform the requested function on an object that is not in the filter graph."
            Case Else : Return String.Format("Unknown error 0x{0:X8}.", hr)
        End Select
    End Function

    ''' <summary>Throws for a failure code (negative HRESULT); success codes, S_FALSE included, pass.</summary>
    Public Shared Sub ThrowExceptionForHR(ByVal hr As Integer)
        If hr < 0 Then
            Throw New COMException(GetErrorText(hr), hr)
        End If
    End Sub
End Class

Public NotInheritable Class DsUtils
    Private Sub New()
    End Sub

    ''' <summary>Frees the format block of a media type (it was allocated with CoTaskMem).</summary>
    Public Shared Sub FreeAMMediaType(ByVal mediaType As AMMediaType)
        If mediaType Is Nothing Then
            Return
        End If
        ' Only the format block is freed here, and unkPtr is left as it is; DirectShowLib's
        ' FreeAMMediaType also releases a non-zero unkPtr and sets it to zero.
        If mediaType.formatPtr <> IntPtr.Zero Then
            Marshal.FreeCoTaskMem(mediaType.formatPtr)
        End If
        mediaType.formatPtr = IntPtr.Zero
        mediaType.formatSize = 0
    End Sub
End Class

''' <summary>
''' Registration of a graph in the running object table, for a graph viewer. There is no such table here: the entry
''' holds its graph until it is disposed.
''' </summary>
Public Class DsROTEntry
    Implements IDisposable

    Private graph As IFilterGraph

    Public Sub New(ByVal graph As IFilterGraph)
        If graph Is Nothing Then
            Throw New ArgumentNullException("graph")
        End If
        Me.graph = graph
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        graph = Nothing
    End Sub
End Class
