' Stand-in for DirectShowLib's DirectShow COM interfaces, reduced to the methods the program calls. Each keeps the
' DirectShow interface id, so GetType(X).GUID is the IID the program asks monikers and builders for. Every method
' returns an HRESULT.

<Guid("56a86895-0ad4-11ce-b03a-0020af0ba770")>
Public Interface IBaseFilter
End Interface

''' <summary>
''' Has no members here, unlike DirectShow's IPin, which offers calls such as ConnectedTo,
''' QueryDirection and EnumMediaTypes; through this interface a pin can be passed on but not
''' queried.
''' </summary>
<Guid("56a86891-0ad4-11ce-b03a-0020af0ba770")>
Public Interface IPin
End Interface

<Guid("56a8689f-0ad4-11ce-b03a-0020af0ba770")>
Public Interface IFilterGraph
    Function AddFilter(ByVal pFilter As IBaseFilter, ByVal pName As String) As Integer
    Function Disconnect(ByVal ppin As IPin) As Integer
End Interface

<Guid("56a868a9-0ad4-11ce-b03a-0020af0ba770")>
Public Interface IGraphBuilder
    Inherits IFilterGraph
End Interface

<Guid("36b73882-c2c8-11cf-8b46-00805f6cef60")>
Public Interface IFilterGraph2
    Inherits IGraphBuilder
End Interface

<Guid("93E5A4E0-2D50-11d2-ABFA-00A0C9C6E38D")>
Public Interface ICaptureGraphBuilder2
    Function SetFiltergraph(ByVal pfg As IGraphBuilder) As Integer
    Function SetOutputFileName(ByVal pType As Guid, ByVal lpstrFile As String, ByRef ppbf As IBaseFilter, ByRef ppSink As IFileSinkFilter) As Integer
    Function FindInterface(ByVal pCategory As DsGuid, ByVal pType As DsGuid, ByVal pbf As IBaseFilter, ByVal riid As Guid, ByRef ppint As Object) As Integer
    Function RenderStream(ByVal PinCategory As DsGuid, ByVal MediaType As DsGuid, ByVal pSource As Object, ByVal pfCompressor As IBaseFilter, ByVal pfRenderer As IBaseFilter) As Integer
    Function FindPin(ByVal pSource As Object, ByVal pindir As PinDirection, ByVal PinCategory As DsGuid, ByVal MediaType As DsGuid, ByVal fUnconnected As Boolean, ByVal ZeroBasedIndex As Integer, ByRef ppPin As IPin) As Integer
End Interface

<Guid("56a868b1-0ad4-11ce-b03a-0020af0ba770")>
Public Interface IMediaControl
    Function Run() As Integer
    Function [Stop]() As Integer
    Function StopWhenReady() As Integer
End Interface

<Guid("56a868c0-0ad4-11ce-b03a-0020af0ba770")>
Public Interface IMediaEventEx
    Function GetEvent(ByRef lEventCode As EventCode, ByRef lParam1 As IntPtr, ByRef lParam2 As IntPtr, ByVal msTimeout As Integer) As Integer
    Function FreeEventParams(ByVal lEvCode As EventCode, ByVal lParam1 As IntPtr, ByVal lParam2 As IntPtr) As Integer
    Function SetNotifyWindow(ByVal hwnd As IntPtr, ByVal lMsg As Integer, ByVal lInstanceData As IntPtr) As Integer
End Interface

<Guid("56a868b4-0ad4-11ce-b03a-0020af0ba770")>
Public Interface IVideoWindow
    Function put_WindowStyle(ByVal WindowStyle As WindowStyle) As Integer
    Function put_Visible(ByVal Visible As OABool) As Integer
    Function put_Owner(ByVal Owner As IntPtr) As Integer
    Function SetWindowPosition(ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer) As Integer
    Function NotifyOwnerMessage(ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
End Interface

<Guid("56a868b5-0ad4-11ce-b03a-0020af0ba770")>
Public Interface IBasicVideo
    Function GetCurrentImage(ByRef pBufferSize As Integer, ByVal pDIBImage As IntPtr) As Integer
End Interface

<Guid("C6E13340-30AC-11d0-A18C-00A0C9118956")>
Public Interface IAMStreamConfig
    Function SetFormat(ByVal pmt As AMMediaType) As Integer
    Function GetFormat(ByRef pmt As AMMediaType) As Integer
    Function GetNumberOfCapabilities(ByRef piCount As Integer, ByRef piSize As Integer) As Integer
    Function GetStreamCaps(ByVal iIndex As Integer, ByRef ppmt As AMMediaType, ByVal pSCC As IntPtr) As Integer
End Interface

<Guid("1bd0ecb0-f8e2-11ce-aac6-0020af0b99a3")>
Public Interface IQualProp
    Function get_FramesDroppedInRenderer(ByRef pcFrames As Integer) As Integer
    Function get_FramesDrawn(ByRef pcFramesDrawn As Integer) As Integer
    Function get_AvgFrameRate(ByRef piAvgFrameRate As Integer) As Integer
    Function get_Jitter(ByRef iJitter As Integer) As Integer
    Function get_AvgSyncOffset(ByRef piAvg As Integer) As Integer
    Function get_DevSyncOffset(ByRef piDev As Integer) As Integer
End Interface

<Guid("6B652FFF-11FE-4fce-92AD-0266B5D7C78F")>
Public Interface ISampleGrabber
    Function SetMediaType(ByVal pType As AMMediaType) As Integer
    Function SetBufferSamples(ByVal BufferThem As Boolean) As Integer
    Function GetCurrentBuffer(ByRef pBufferSize As Integer, ByVal pBuffer As IntPtr) As Integer
End Interface

''' <summary>
''' Empty here, unlike DirectShow's IFileSinkFilter, whose SetFileName and GetCurFile set and report
''' the output file, so the name given to SetOutputFileName cannot be read back through it.
''' </summary>
<Guid("a2104830-7c70-11cf-8bce-00aa00a3f1a6")>
Public Interface IFileSinkFilter
End Interface

<Guid("55272A00-42CB-11CE-8135-00AA004BB851")>
Public Interface IPropertyBag
    Function Read(ByVal pszPropName As String, ByRef pVar As Object, ByVal pErrorLog As IErrorLog) As Integer
End Interface

''' <summary>
''' Has no AddError method here, unlike the COM IErrorLog.
''' </summary>
<Guid("3127CA40-446E-11CE-8135-00AA004BB851")>
Public Interface IErrorLog
End Interface

<Guid("29840822-5B84-11D0-BD3B-00A0C911CE86")>
Public Interface ICreateDevEnum
    Function CreateClassEnumerator(ByVal pType As Guid, ByRef ppEnumMoniker As IEnumMoniker, ByVal dwFlags As CDef) As Integer
End Interface
