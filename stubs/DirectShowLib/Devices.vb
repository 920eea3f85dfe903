' Stand-in for DirectShowLib's device enumeration (DsDevice, and CreateDevEnum, the System Device Enumerator, with
' its monikers and property bags) and for the device filters those monikers bind to. It lists the module's
' DirectShow devices as Windows shows them: its UVC video interface, opened through the KS proxy, with the video
' formats the module offers; its audio interface, opened through the waveIn capture filter; and one audio renderer.

Public Class DsDevice
    Private ReadOnly m_Mon As IMoniker
    Private m_Name As String

    Public Sub New(ByVal Mon As IMoniker)
        m_Mon = Mon
    End Sub

    Public ReadOnly Property Mon As IMoniker
        Get
            Return m_Mon
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            If m_Name Is Nothing Then
                m_Name = GetPropBagValue("FriendlyName")
            End If
            Return m_Name
        End Get
    End Property

    ''' <summary>The devices of a filter category; an empty array when it has none.</summary>
    Public Shared Function GetDevicesOfCat(ByVal FilterCategory As Guid) As DsDevice()
        Dim devices As New List(Of DsDevice)
        Dim enumMon As IEnumMoniker = Nothing
        Dim devEnum As ICreateDevEnum = New CreateDevEnum
        Dim hr As Integer = devEnum.CreateClassEnumerator(FilterCategory, enumMon, CDef.None)
        DsError.ThrowExceptionForHR(hr)
        If hr = S_OK Then
            Dim mon(0) As IMoniker
            While enumMon.Next(1, mon, IntPtr.Zero) = S_OK
                devices.Add(New DsDevice(mon(0)))
            End While
        End If
        Return devices.ToArray()
    End Function

    ''' <summary>A property of the device ("FriendlyName", "CLSID"), or Nothing when it has no such property.</summary>
    Public Function GetPropBagValue(ByVal sPropName As String) As String
        Dim bagObj As Object = Nothing
        Dim iid As Guid = GetType(IPropertyBag).GUID
        m_Mon.BindToStorage(Nothing, Nothing, iid, bagObj)
        Dim value As Object = Nothing
        If DirectCast(bagObj, IPropertyBag).Read(sPropName, value, Nothing) <> S_OK Then
            Return Nothing
        End If
        Return CStr(value)
    End Function
End Class

''' <summary>The System Device Enumerator.</summary>
Public Class CreateDevEnum
    Implements ICreateDevEnum

    ''' <summary>S_FALSE and no enumerator for a category without devices, as DirectShow does.</summary>
    Public Function CreateClassEnumerator(ByVal pType As Guid, ByRef ppEnumMoniker As IEnumMoniker, ByVal dwFlags As CDef) As Integer Implements ICreateDevEnum.CreateClassEnumerator
        Dim entries As List(Of DeviceEntry) = DeviceCatalog.OfCategory(pType)
        If entries.Count = 0 Then
            ppEnumMoniker = Nothing
            Return S_FALSE
        End If
        ' The dwFlags argument is ignored here, whereas the System Device Enumerator uses it to
        ' narrow the devices it lists.
        ppEnumMoniker = New DeviceMonikerEnum(entries.Select(Function(e) CType(New DeviceMoniker(e), IMoniker)).ToList(), 0)
        Return S_OK
    End Function
End Class

''' <summary>One registered device: its friendly name, the CLSID of the filter that opens it, and that filter.</summary>
Friend Class DeviceEntry
    Friend ReadOnly FriendlyName As String
    Friend ReadOnly Clsid As Guid
    Friend ReadOnly CreateFilter As Func(Of IBaseFilter)

    Friend Sub New(ByVal friendlyName As String, ByVal clsid As Guid, ByVal createFilter As Func(Of IBaseFilter))
        Me.FriendlyName = friendlyName
        Me.Clsid = clsid
        Me.CreateFilter = createFilter
    End Sub
End Class

Friend Module DeviceCatalog
    Friend Const VideoDeviceName As String = "SYRILIA SHARE2"
    Friend Const AudioDeviceName As String = "SYRILIA SHARE2 Audio"
    Friend Const AudioRendererName As String = "Default WaveOut Device"
    ''' <summary>KS proxy: the filter for every WDM (UVC) video capture device.</summary>
    Friend ReadOnly KsProxyClsid As Guid = New Guid("17CCA71B-ECD7-11D0-B908-00A0C9223196")
    ''' <summary>The waveIn audio capture filter.</summary>
    Friend ReadOnly AudioRecordClsid As Guid = New Guid("E30629D2-27E5-11CE-875D-00608CB78066")
    ''' <summary>The waveOut audio renderer (AudioRender).</summary>
    Friend ReadOnly AudioRenderClsid As Guid = New Guid("E30629D1-27E5-11CE-875D-00608CB78066")

    ''' <summary>
    ''' The entries are fixed and do not depend on the simulated module's state, so the video and
    ''' audio devices are listed even while the module runs its bootloader. In Windows, a UVC device
    ''' appears in these categories only while it is enumerated as one.
    ''' </summary>
    Friend Function OfCategory(ByVal category As Guid) As List(Of DeviceEntry)
        Dim entries As New List(Of DeviceEntry)
        If category = FilterCategory.VideoInputDevice Then
            entries.Add(New DeviceEntry(VideoDeviceName, KsProxyClsid, Function() New VideoCaptureDevice()))
        ElseIf category = FilterCategory.AudioInputDevice Then
            entries.Add(New DeviceEntry(AudioDeviceName, AudioRecordClsid, Function() New AudioCaptureDevice()))
        ElseIf category = FilterCategory.AudioRendererCategory Then
            entries.Add(New DeviceEntry(AudioRendererName, AudioRenderClsid, Function() New AudioRender()))
        End If
        Return entries
    End Function
End Module

''' <summary>A device moniker: binds to the device's property bag or to a new instance of its filter.</summary>
Friend Class DeviceMoniker
    Implements IMoniker

    Private ReadOnly entry As DeviceEntry

    Friend Sub New(ByVal entry As DeviceEntry)
        Me.entry = entry
    End Sub

    Public Sub BindToObject(ByVal pbc As IBindCtx, ByVal pmkToLeft As IMoniker, ByRef riidResult As Guid, ByRef ppvResult As Object) Implements IMoniker.BindToObject
        Dim filter As IBaseFilter = entry.CreateFilter()
        If Not Offers(filter, riidResult) Then
            Throw New COMException(DsError.GetErrorText(E_NOINTERFACE), E_NOINTERFACE)
        End If
        ppvResult = filter
    End Sub

    Public Sub BindToStorage(ByVal pbc As IBindCtx, ByVal pmkToLeft As IMoniker, ByRef riid As Guid, ByRef ppvObj As Object) Implements IMoniker.BindToStorage
        If riid <> GetType(IPropertyBag).GUID Then
            Throw New COMException(DsError.GetErrorText(E_NOINTERFACE), E_NOINTERFACE)
        End If
        ppvObj = New DevicePropertyBag(entry)
    End Sub

    Public Sub CommonPrefixWith(ByVal pmkOther As IMoniker, ByRef ppmkPrefix As IMoniker) Implements IMoniker.CommonPrefixWith
        Throw New NotImplementedException()
    End Sub

    Public Sub ComposeWith(ByVal pmkRight As IMoniker, ByVal fOnlyIfNotGeneric As Boolean, ByRef ppmkComposite As IMoniker) Implements IMoniker.ComposeWith
        Throw New NotImplementedException()
    End Sub

    Public Sub [Enum](ByVal fForward As Boolean, ByRef ppenumMoniker As IEnumMoniker) Implements IMoniker.Enum
        Throw New NotImplementedException()
    End Sub

    Public Sub GetClassID(ByRef pClassID As Guid) Implements IMoniker.GetClassID
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' Only the two bind methods do anything in this moniker, and the other IMoniker members throw
    ''' or return E_NOTIMPL. A Windows device moniker answers GetDisplayName with the device path,
    ''' which DirectShowLib's DsDevice reads for its DevicePath.
    ''' </summary>
    Public Sub GetDisplayName(ByVal pbc As IBindCtx, ByVal pmkToLeft As IMoniker, ByRef ppszDisplayName As String) Implements IMoniker.GetDisplayName
        Throw New NotImplementedException()
    End Sub

    Public Sub GetSizeMax(ByRef pcbSize As Long) Implements IMoniker.GetSizeMax
        Throw New NotImplementedException()
    End Sub

    Public Sub GetTimeOfLastChange(ByVal pbc As IBindCtx, ByVal pmkToLeft As IMoniker, ByRef pFileTime As System.Runtime.InteropServices.ComTypes.FILETIME) Implements IMoniker.GetTimeOfLastChange
        Throw New NotImplementedException()
    End Sub

    Public Sub Hash(ByRef pdwHash As Integer) Implements IMoniker.Hash
        Throw New NotImplementedException()
    End Sub

    Public Sub Inverse(ByRef ppmk As IMoniker) Implements IMoniker.Inverse
        Throw New NotImplementedException()
    End Sub

    Public Function IsDirty() As Integer Implements IMoniker.IsDirty
        Return E_NOTIMPL
    End Function

    Public Function IsEqual(ByVal pmkOtherMoniker As IMoniker) As Integer Implements IMoniker.IsEqual
        Return E_NOTIMPL
    End Function

    Public Function IsRunning(ByVal pbc As IBindCtx, ByVal pmkToLeft As IMoniker, ByVal pmkNewlyRunning As IMoniker) As Integer Implements IMoniker.IsRunning
        Return E_NOTIMPL
    End Function

    Public Function IsSystemMoniker(ByRef pdwMksys As Integer) As Integer Implements IMoniker.IsSystemMoniker
        Return E_NOTIMPL
    End Function

    Public Sub Load(ByVal pStm As IStream) Implements IMoniker.Load
        Throw New NotImplementedException()
    End Sub

    Public Sub ParseDisplayName(ByVal pbc As IBindCtx, ByVal pmkToLeft As IMoniker, ByVal pszDisplayName As String, ByRef pchEaten As Integer, ByRef ppmkOut As IMoniker) Implements IMoniker.ParseDisplayName
        Throw New NotImplementedException()
    End Sub

    Public Sub Reduce(ByVal pbc As IBindCtx, ByVal dwReduceHowFar As Integer, ByRef ppmkToLeft As IMoniker, ByRef ppmkReduced As IMoniker) Implements IMoniker.Reduce
        Throw New NotImplementedException()
    End Sub

    Public Sub RelativePathTo(ByVal pmkOther As IMoniker, ByRef ppmkRelPath As IMoniker) Implements IMoniker.RelativePathTo
        Throw New NotImplementedException()
    End Sub

    Public Sub Save(ByVal pStm As IStream, ByVal fClearDirty As Boolean) Implements IMoniker.Save
        Throw New NotImplementedException()
    End Sub
End Class

Friend Class DeviceMonikerEnum
    Implements IEnumMoniker

    Private ReadOnly monikers As List(Of IMoniker)
    Private position As Integer

    Friend Sub New(ByVal monikers As List(Of IMoniker), ByVal position As Integer)
        Me.monikers = monikers
        Me.position = position
    End Sub

    Public Function [Next](ByVal celt As Integer, ByVal rgelt() As IMoniker, ByVal pceltFetched As IntPtr) As Integer Implements IEnumMoniker.Next
        Dim fetched As Integer = 0
        While fetched < celt AndAlso position < monikers.Count
            rgelt(fetched) = monikers(position)
            fetched += 1
            position += 1
        End While
        If pceltFetched <> IntPtr.Zero Then
            Marshal.WriteInt32(pceltFetched, fetched)
        End If
        Return If(fetched = celt, S_OK, S_FALSE)
    End Function

    Public Function Skip(ByVal celt As Integer) As Integer Implements IEnumMoniker.Skip
        position += celt
        If position > monikers.Count Then
            position = monikers.Count
            Return S_FALSE
        End If
        Return S_OK
    End Function

    Public Sub Reset() Implements IEnumMoniker.Reset
        position = 0
    End Sub

    Public Sub Clone(ByRef ppenum As IEnumMoniker) Implements IEnumMoniker.Clone
        ppenum = New DeviceMonikerEnum(monikers, position)
    End Sub
End Class

Friend Class DevicePropertyBag
    Implements IPropertyBag

    Private ReadOnly entry As DeviceEntry

    Friend Sub New(ByVal entry As DeviceEntry)
        Me.entry = entry
    End Sub

    Public Function Read(ByVal pszPropName As String, ByRef pVar As Object, ByVal pErrorLog As IErrorLog) As Integer Implements IPropertyBag.Read
        Select Case pszPropName
            Case "FriendlyName"
                pVar = entry.FriendlyName
            Case "CLSID"
                pVar = entry.Clsid.ToString("B").ToUpperInvariant()
            Case Else
                pVar = Nothing
                Return HR_FILE_NOT_FOUND
        End Select
        Return S_OK
    End Function
End Class

''' <summary>A video format of the module: subtype, frame size and the range of frame intervals (100 ns units).</summary>
Friend Class VideoMode
    Friend ReadOnly SubType As Guid
    Friend ReadOnly FourCC As Integer
    Friend ReadOnly BitCount As Short
    Friend ReadOnly Width As Integer
    Friend ReadOnly Height As Integer
    Friend ReadOnly MinFrameInterval As Long
    Friend ReadOnly MaxFrameInterval As Long

    Friend Sub New(ByVal subType As Guid, ByVal bitCount As Short, ByVal width As Integer, ByVal height As Integer, ByVal minFrameInterval As Long, ByVal maxFrameInterval As Long)
        Me.SubType = subType
        Me.FourCC = BitConverter.ToInt32(subType.ToByteArray(), 0)
        Me.BitCount = bitCount
        Me.Width = width
        Me.Height = height
        Me.MinFrameInterval = minFrameInterval
        Me.MaxFrameInterval = maxFrameInterval
    End Sub

    Friend ReadOnly Property ImageSize As Integer
        Get
            Return Width * Height * BitCount \ 8
        End Get
    End Property

    Friend Function BitsPerSecond(ByVal frameInterval As Long) As Integer
        Return CInt(Math.Min(Integer.MaxValue, ImageSize * 8L * 10000000L \ frameInterval))
    End Function
End Class

''' <summary>
''' The capture pin of the module's video filter, with its formats (IAMStreamConfig). A new filter starts in the first
''' format at its highest frame rate.
''' </summary>
Friend Class StreamConfigPin
    Inherits StandInPin
    Implements IAMStreamConfig

    Private ReadOnly modes As VideoMode()
    Private current As VideoMode
    Private currentInterval As Long

    Friend Sub New(ByVal owner As FilterCore, ByVal modes As VideoMode())
        MyBase.New(owner, PinDirection.Output, PinCategory.Capture, MediaType.Video)
        Me.modes = modes
        current = modes(0)
        currentInterval = modes(0).MinFrameInterval
    End Sub

    Public Function GetNumberOfCapabilities(ByRef piCount As Integer, ByRef piSize As Integer) As Integer Implements IAMStreamConfig.GetNumberOfCapabilities
        piCount = modes.Length
        piSize = Marshal.SizeOf(GetType(VideoStreamConfigCaps))
        Return S_OK
    End Function

    ''' <summary>The media type of one format, at its highest rate, and its ranges written to pSCC.</summary>
    Public Function GetStreamCaps(ByVal iIndex As Integer, ByRef ppmt As AMMediaType, ByVal pSCC As IntPtr) As Integer Implements IAMStreamConfig.GetStreamCaps
        ppmt = Nothing
        If iIndex < 0 Then
            Return E_INVALIDARG
        End If
        If iIndex >= modes.Length Then
            Return S_FALSE
        End If
        If pSCC = IntPtr.Zero Then
            Return E_POINTER
        End If
        Dim mode As VideoMode = modes(iIndex)
        Dim caps As New VideoStreamConfigCaps
        Dim size As New System.Drawing.Size(mode.Width, mode.Height)
        caps.guid = FormatType.VideoInfo
        caps.InputSize = size
        caps.MinCroppingSize = size
        caps.MaxCroppingSize = size
        caps.MinOutputSize = size
        caps.MaxOutputSize = size
        caps.MinFrameInterval = mode.MinFrameInterval
        caps.MaxFrameInterval = mode.MaxFrameInterval
        caps.MinBitsPerSecond = mode.BitsPerSecond(mode.MaxFrameInterval)
        caps.MaxBitsPerSecond = mode.BitsPerSecond(mode.MinFrameInterval)
        Marshal.StructureToPtr(caps, pSCC, False)
        ppmt = NewMediaType(mode, mode.MinFrameInterval)
        Return S_OK
    End Function

    Public Function GetFormat(ByRef pmt As AMMediaType) As Integer Implements IAMStreamConfig.GetFormat
        pmt = NewMediaType(current, currentInterval)
        Return S_OK
    End Function

    ''' <summary>Takes one of the offered formats with a frame interval inside its range, while the graph is stopped.</summary>
    Public Function SetFormat(ByVal pmt As AMMediaType) As Integer Implements IAMStreamConfig.SetFormat
        If pmt Is Nothing Then
            Return E_POINTER
        End If
        If Owner.Graph IsNot Nothing AndAlso Owner.Graph.IsRunning Then
            Return VFW_E_NOT_STOPPED
        End If
        If pmt.majorType <> MediaType.Video OrElse pmt.formatType <> FormatType.VideoInfo OrElse pmt.formatPtr = IntPtr.Zero OrElse pmt.formatSize < Marshal.SizeOf(GetType(VideoInfoHeader)) Then
            Return VFW_E_INVALIDMEDIATYPE
        End If
        Dim vih As VideoInfoHeader = CType(Marshal.PtrToStructure(pmt.formatPtr, GetType(VideoInfoHeader)), VideoInfoHeader)
        For Each mode As VideoMode In modes
            If mode.SubType = pmt.subType AndAlso mode.Width = vih.BmiHeader.Width AndAlso mode.Height = Math.Abs(vih.BmiHeader.Height) Then
                If vih.AvgTimePerFrame < mode.MinFrameInterval OrElse vih.AvgTimePerFrame > mode.MaxFrameInterval Then
                    Return VFW_E_INVALIDMEDIATYPE
                End If
                current = mode
                currentInterval = vih.AvgTimePerFrame
                Return S_OK
            End If
        Next
        Return VFW_E_INVALIDMEDIATYPE
    End Function

    ''' <summary>A media type with a VIDEOINFOHEADER format block in CoTaskMem, freed by DsUtils.FreeAMMediaType.</summary>
    Private Shared Function NewMediaType(ByVal mode As VideoMode, ByVal frameInterval As Long) As AMMediaType
        Dim vih As New VideoInfoHeader
        vih.AvgTimePerFrame = frameInterval
        vih.BitRate = mode.BitsPerSecond(frameInterval)
        vih.BmiHeader.Size = Marshal.SizeOf(GetType(BitmapInfoHeader))
        vih.BmiHeader.Width = mode.Width
        vih.BmiHeader.Height = mode.Height
        vih.BmiHeader.Planes = 1
        vih.BmiHeader.BitCount = mode.BitCount
        vih.BmiHeader.Compression = mode.FourCC
        vih.BmiHeader.ImageSize = mode.ImageSize

        Dim mt As New AMMediaType
        mt.majorType = MediaType.Video
        mt.subType = mode.SubType
        mt.fixedSizeSamples = (mode.SubType = MediaSubType.YUY2)
        mt.temporalCompression = False
        mt.sampleSize = mode.ImageSize
        mt.formatType = FormatType.VideoInfo
        mt.formatSize = Marshal.SizeOf(GetType(VideoInfoHeader))
        mt.formatPtr = Marshal.AllocCoTaskMem(mt.formatSize)
        Marshal.StructureToPtr(vih, mt.formatPtr, False)
        Return mt
    End Function
End Class

''' <summary>The module's video capture filter (KS proxy on its UVC interface): a capture and a preview pin.</summary>
Friend Class VideoCaptureDevice
    Implements IBaseFilter, IStandInFilter

    ''' <summary>YUY2 and MJPG at 1920x1080 and 1280x720; 166667 is 60 fps, 1333333 is 7.5 fps, 2000000 is 5 fps.</summary>
    Private Shared ReadOnly Modes As VideoMode() = {
        New VideoMode(MediaSubType.YUY2, 16, 1920, 1080, 166667, 2000000),
        New VideoMode(MediaSubType.YUY2, 16, 1280, 720, 166667, 2000000),
        New VideoMode(MediaSubType.MJPG, 24, 1920, 1080, 166667, 1333333),
        New VideoMode(MediaSubType.MJPG, 24, 1280, 720, 166667, 1333333)}

    Private ReadOnly _core As New FilterCore

    Friend Sub New()
        _core.Pins.Add(New StreamConfigPin(_core, Modes))
        _core.AddPin(PinDirection.Output, PinCategory.Preview, MediaType.Video)
    End Sub

    Friend ReadOnly Property Core As FilterCore Implements IStandInFilter.Core
        Get
            Return _core
        End Get
    End Property
End Class

''' <summary>The module's audio capture filter (waveIn on its audio interface).</summary>
Friend Class AudioCaptureDevice
    Implements IBaseFilter, IStandInFilter

    Private ReadOnly _core As New FilterCore

    Friend Sub New()
        _core.AddPin(PinDirection.Output, PinCategory.Capture, MediaType.Audio)
    End Sub

    Friend ReadOnly Property Core As FilterCore Implements IStandInFilter.Core
        Get
            Return _core
        End Get
    End Property
End Class
