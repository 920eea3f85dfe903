' Stand-in for DirectShowLib's graph classes: the Filter Graph Manager (FilterGraph), the Capture Graph Builder
' (CaptureGraphBuilder2) and the filters the program creates with New (AudioRender, VideoRendererDefault,
' SampleGrabber), plus the WM ASF Writer that SetOutputFileName adds. A graph holds its filters, their pins and the
' connections between them, and its run state. No data flows: nothing is captured, drawn, played or written.

''' <summary>A pin of a stand-in filter.</summary>
Friend Class StandInPin
    Implements IPin

    Friend ReadOnly Owner As FilterCore
    Friend ReadOnly Direction As PinDirection
    ''' <summary>PinCategory of an output pin; Guid.Empty for an input pin.</summary>
    Friend ReadOnly Category As Guid
    ''' <summary>The major media type the pin carries or accepts; Guid.Empty for any.</summary>
    Friend MajorType As Guid
    Friend Peer As StandInPin

    Friend Sub New(ByVal owner As FilterCore, ByVal direction As PinDirection, ByVal category As Guid, ByVal majorType As Guid)
        Me.Owner = owner
        Me.Direction = direction
        Me.Category = category
        Me.MajorType = majorType
    End Sub
End Class

''' <summary>What every stand-in filter has: its pins, and the graph it was added to.</summary>
Friend Class FilterCore
    Friend ReadOnly Pins As New List(Of StandInPin)
    Friend Graph As FilterGraph
    Friend Name As String

    Friend Sub AddPin(ByVal direction As PinDirection, ByVal category As Guid, ByVal majorType As Guid)
        Pins.Add(New StandInPin(Me, direction, category, majorType))
    End Sub

    ''' <summary>The pins of one direction, of the category and major type asked for (Nothing: any).</summary>
    Friend Function FindPins(ByVal direction As PinDirection, ByVal category As DsGuid, ByVal majorType As DsGuid, ByVal unconnectedOnly As Boolean) As List(Of StandInPin)
        Return Pins.Where(Function(p) p.Direction = direction AndAlso DsGuid.Matches(category, p.Category) AndAlso
                              (majorType Is Nothing OrElse p.MajorType = Guid.Empty OrElse p.MajorType = majorType.Value) AndAlso
                              (Not unconnectedOnly OrElse p.Peer Is Nothing)).ToList()
    End Function
End Class

Friend Interface IStandInFilter
    Inherits IBaseFilter
    ReadOnly Property Core As FilterCore
End Interface

Friend Module Com
    ''' <summary>True when the object implements the interface with this IID (what QueryInterface answers).</summary>
    Friend Function Offers(ByVal obj As Object, ByVal iid As Guid) As Boolean
        Return obj IsNot Nothing AndAlso obj.GetType().GetInterfaces().Any(Function(t) t.GUID = iid)
    End Function
End Module

Public Class FilterGraph
    Implements IFilterGraph2, IMediaControl, IMediaEventEx, IVideoWindow, IBasicVideo

    Private ReadOnly filters As New List(Of IStandInFilter)
    Private running As Boolean
    Private notifyWindow As IntPtr
    Private notifyMessage As Integer
    Private owner As IntPtr
    Private style As WindowStyle
    Private visible As OABool
    Private position As System.Drawing.Rectangle

    Friend ReadOnly Property IsRunning As Boolean
        Get
            Return running
        End Get
    End Property

    Public Function AddFilter(ByVal pFilter As IBaseFilter, ByVal pName As String) As Integer Implements IFilterGraph.AddFilter
        Dim filter As IStandInFilter = TryCast(pFilter, IStandInFilter)
        If filter Is Nothing Then
            Return E_POINTER
        End If
        If filter.Core.Graph IsNot Nothing Then
            Return E_INVALIDARG
        End If
        filter.Core.Graph = Me
        filter.Core.Name = pName
        filters.Add(filter)
        Return S_OK
    End Function

    ''' <summary>Breaks the connection on this pin only, as DirectShow does; its peer keeps its side.</summary>
    Public Function Disconnect(ByVal ppin As IPin) As Integer Implements IFilterGraph.Disconnect
        Dim pin As StandInPin = TryCast(ppin, StandInPin)
        If pin Is Nothing Then
            Return E_POINTER
        End If
        If pin.Owner.Graph IsNot Me Then
            Return VFW_E_NOT_IN_GRAPH
        End If
        If running Then
            Return VFW_E_NOT_STOPPED
        End If
        If pin.Peer Is Nothing Then
            Return S_FALSE
        End If
        pin.Peer = Nothing
        Return S_OK
    End Function

    Public Function Run() As Integer Implements IMediaControl.Run
        running = True
        Return S_OK
    End Function

    Public Function [Stop]() As Integer Implements IMediaControl.Stop
        running = False
        Return S_OK
    End Function

    Public Function StopWhenReady() As Integer Implements IMediaControl.StopWhenReady
        running = False
        Return S_OK
    End Function

    ''' <summary>
    ''' Nothing streams through a stand-in graph, so it raises no events: the queue is empty and GetEvent times out at
    ''' once, as DirectShow does, with E_ABORT.
    ''' </summary>
    Public Function GetEvent(ByRef lEventCode As EventCode, ByRef lParam1 As IntPtr, ByRef lParam2 As IntPtr, ByVal msTimeout As Integer) As Integer Implements IMediaEventEx.GetEvent
        lEventCode = CType(0, EventCode)
        lParam1 = IntPtr.Zero
        lParam2 = IntPtr.Zero
        Return E_ABORT
    End Function

    Public Function FreeEventParams(ByVal lEvCode As EventCode, ByVal lParam1 As IntPtr, ByVal lParam2 As IntPtr) As Integer Implements IMediaEventEx.FreeEventParams
        Return S_OK
    End Function

    Public Function SetNotifyWindow(ByVal hwnd As IntPtr, ByVal lMsg As Integer, ByVal lInstanceData As IntPtr) As Integer Implements IMediaEventEx.SetNotifyWindow
        notifyWindow = hwnd
        notifyMessage = lMsg
        Return S_OK
    End Function

    ''' <summary>The window and image calls go to a video renderer; a graph without one has no such interface.</summary>
    Private ReadOnly Property HasVideoRenderer As Boolean
        Get
            Return filters.OfType(Of VideoRendererDefault)().Any()
        End Get
    End Property

    Public Function put_WindowStyle(ByVal WindowStyle As WindowStyle) As Integer Implements IVideoWindow.put_WindowStyle
        If Not HasVideoRenderer Then
            Return E_NOINTERFACE
        End If
        style = WindowStyle
        Return S_OK
    End Function

    Public Function put_Visible(ByVal Visible As OABool) As Integer Implements IVideoWindow.put_Visible
        If Not HasVideoRenderer Then
            Return E_NOINTERFACE
        End If
        Me.visible = Visible
        Return S_OK
    End Function

    Public Function put_Owner(ByVal Owner As IntPtr) As Integer Implements IVideoWindow.put_Owner
        If Not HasVideoRenderer Then
            Return E_NOINTERFACE
        End If
        Me.owner = Owner
        Return S_OK
    End Function

    Public Function SetWindowPosition(ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer) As Integer Implements IVideoWindow.SetWindowPosition
        If Not HasVideoRenderer Then
            Return E_NOINTERFACE
        End If
        position = New System.Drawing.Rectangle(Left, Top, Width, Height)
        Return S_OK
    End Function

    Public Function NotifyOwnerMessage(ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer Implements IVideoWindow.NotifyOwnerMessage
        If Not HasVideoRenderer Then
            Return E_NOINTERFACE
        End If
        Return S_OK
    End Function

    ''' <summary>No frame is ever drawn here, so there is no current image to copy.</summary>
    Public Function GetCurrentImage(ByRef pBufferSize As Integer, ByVal pDIBImage As IntPtr) As Integer Implements IBasicVideo.GetCurrentImage
        If Not HasVideoRenderer Then
            Return E_NOINTERFACE
        End If
        Return VFW_E_WRONG_STATE
    End Function
End Class

Public Class CaptureGraphBuilder2
    Implements ICaptureGraphBuilder2

    Private graph As FilterGraph

    Public Function SetFiltergraph(ByVal pfg As IGraphBuilder) As Integer Implements ICaptureGraphBuilder2.SetFiltergraph
        If graph IsNot Nothing Then
            Return E_UNEXPECTED
        End If
        graph = TryCast(pfg, FilterGraph)
        If graph Is Nothing Then
            Return E_POINTER
        End If
        Return S_OK
    End Function

    ''' <summary>Adds a file writer to the graph; of the writers only the ASF (Windows Media) one is stood in for.</summary>
    Public Function SetOutputFileName(ByVal pType As Guid, ByVal lpstrFile As String, ByRef ppbf As IBaseFilter, ByRef ppSink As IFileSinkFilter) As Integer Implements ICaptureGraphBuilder2.SetOutputFileName
        ppbf = Nothing
        ppSink = Nothing
        If graph Is Nothing Then
            Return E_UNEXPECTED
        End If
        If pType <> MediaSubType.Asf Then
            Return E_NOTIMPL
        End If
        If String.IsNullOrEmpty(lpstrFile) Then
            Return E_INVALIDARG
        End If
        Dim writer As New AsfWriter(lpstrFile)
        Dim hr As Integer = graph.AddFilter(writer, "WM ASF Writer")
        If hr < 0 Then
            Return hr
        End If
        ppbf = writer
        ppSink = writer
        Return S_OK
    End Function

    ''' <summary>Looks for the interface on the filter's output pins of that category and type, then on the filter.</summary>
    Public Function FindInterface(ByVal pCategory As DsGuid, ByVal pType As DsGuid, ByVal pbf As IBaseFilter, ByVal riid As Guid, ByRef ppint As Object) As Integer Implements ICaptureGraphBuilder2.FindInterface
        ppint = Nothing
        Dim filter As IStandInFilter = TryCast(pbf, IStandInFilter)
        If filter Is Nothing Then
            Return E_POINTER
        End If
        For Each pin As StandInPin In filter.Core.FindPins(PinDirection.Output, pCategory, pType, False)
            If Offers(pin, riid) Then
                ppint = pin
                Return S_OK
            End If
        Next
        If pCategory Is Nothing AndAlso Offers(filter, riid) Then
            ppint = filter
            Return S_OK
        End If
        Return E_NOINTERFACE
    End Function

    ''' <summary>
    ''' Connects a free output pin of the source (of that category and type) to the compressor, if given, and on to the
    ''' renderer. All filters must be in the graph already.
    ''' </summary>
    Public Function RenderStream(ByVal PinCategory As DsGuid, ByVal MediaType As DsGuid, ByVal pSource As Object, ByVal pfCompressor As IBaseFilter, ByVal pfRenderer As IBaseFilter) As Integer Implements ICaptureGraphBuilder2.RenderStream
        If graph Is Nothing Then
            Return E_UNEXPECTED
        End If
        Dim outPin As StandInPin = TryCast(pSource, StandInPin)
        If outPin Is Nothing Then
            Dim source As IStandInFilter = TryCast(pSource, IStandInFilter)
            If source Is Nothing Then
                Return E_POINTER
            End If
            If source.Core.Graph IsNot graph Then
                Return VFW_E_NOT_IN_GRAPH
            End If
            Dim pins As List(Of StandInPin) = source.Core.FindPins(PinDirection.Output, PinCategory, MediaType, True)
            If pins.Count = 0 Then
                Return E_FAIL
            End If
            outPin = pins(0)
        End If

        ' The stand-in has no default renderer to pick, so there must be a filter to connect to.
        Dim stages As New List(Of IBaseFilter)
        If pfCompressor IsNot Nothing Then
            stages.Add(pfCompressor)
        End If
        If pfRenderer IsNot Nothing Then
            stages.Add(pfRenderer)
        End If
        If stages.Count = 0 Then
            Return E_INVALIDARG
        End If

        For i As Integer = 0 To stages.Count - 1
            Dim stage As IStandInFilter = TryCast(stages(i), IStandInFilter)
            If stage Is Nothing Then
                Return E_POINTER
            End If
            If stage.Core.Graph IsNot graph Then
                Return VFW_E_NOT_IN_GRAPH
            End If
            Dim hr As Integer = Connect(outPin, stage)
            If hr < 0 Then
                Return hr
            End If
            If i < stages.Count - 1 Then
                Dim outs As List(Of StandInPin) = stage.Core.FindPins(PinDirection.Output, Nothing, Nothing, True)
                If outs.Count = 0 Then
                    Return VFW_E_CANNOT_CONNECT
                End If
                outPin = outs(0)
            End If
        Next
        Return S_OK
    End Function

    Private Function Connect(ByVal outPin As StandInPin, ByVal downstream As IStandInFilter) As Integer
        If graph.IsRunning Then
            Return VFW_E_NOT_STOPPED
        End If
        If outPin.Peer IsNot Nothing Then
            Return VFW_E_ALREADY_CONNECTED
        End If
        For Each inPin As StandInPin In downstream.Core.FindPins(PinDirection.Input, Nothing, Nothing, True)
            If inPin.MajorType = Guid.Empty OrElse outPin.MajorType = Guid.Empty OrElse inPin.MajorType = outPin.MajorType Then
                outPin.Peer = inPin
                inPin.Peer = outPin
                Return S_OK
            End If
        Next
        Return VFW_E_CANNOT_CONNECT
    End Function

    Public Function FindPin(ByVal pSource As Object, ByVal pindir As PinDirection, ByVal PinCategory As DsGuid, ByVal MediaType As DsGuid, ByVal fUnconnected As Boolean, ByVal ZeroBasedIndex As Integer, ByRef ppPin As IPin) As Integer Implements ICaptureGraphBuilder2.FindPin
        ppPin = Nothing
        Dim filter As IStandInFilter = TryCast(pSource, IStandInFilter)
        If filter Is Nothing Then
            Return E_POINTER
        End If
        Dim pins As List(Of StandInPin) = filter.Core.FindPins(pindir, PinCategory, MediaType, fUnconnected)
        If ZeroBasedIndex < 0 OrElse ZeroBasedIndex >= pins.Count Then
            Return E_FAIL
        End If
        ppPin = pins(ZeroBasedIndex)
        Return S_OK
    End Function
End Class

''' <summary>The waveOut audio renderer. Nothing is played.</summary>
Public Class AudioRender
    Implements IBaseFilter, IStandInFilter

    Private ReadOnly _core As New FilterCore

    Public Sub New()
        _core.AddPin(PinDirection.Input, Guid.Empty, MediaType.Audio)
    End Sub

    Friend ReadOnly Property Core As FilterCore Implements IStandInFilter.Core
        Get
            Return _core
        End Get
    End Property
End Class

''' <summary>The default video renderer. Nothing is drawn, so its quality counters all stay at zero.</summary>
Public Class VideoRendererDefault
    Implements IBaseFilter, IStandInFilter, IQualProp

    Private ReadOnly _core As New FilterCore

    Public Sub New()
        _core.AddPin(PinDirection.Input, Guid.Empty, MediaType.Video)
    End Sub

    Friend ReadOnly Property Core As FilterCore Implements IStandInFilter.Core
        Get
            Return _core
        End Get
    End Property

    Public Function get_FramesDroppedInRenderer(ByRef pcFrames As Integer) As Integer Implements IQualProp.get_FramesDroppedInRenderer
        pcFrames = 0
        Return S_OK
    End Function

    Public Function get_FramesDrawn(ByRef pcFramesDrawn As Integer) As Integer Implements IQualProp.get_FramesDrawn
        pcFramesDrawn = 0
        Return S_OK
    End Function

    ''' <summary>In hundredths of a frame per second; no frame drawn gives 0.</summary>
    Public Function get_AvgFrameRate(ByRef piAvgFrameRate As Integer) As Integer Implements IQualProp.get_AvgFrameRate
        piAvgFrameRate = 0
        Return S_OK
    End Function

    Public Function get_Jitter(ByRef iJitter As Integer) As Integer Implements IQualProp.get_Jitter
        iJitter = 0
        Return S_OK
    End Function

    Public Function get_AvgSyncOffset(ByRef piAvg As Integer) As Integer Implements IQualProp.get_AvgSyncOffset
        piAvg = 0
        Return S_OK
    End Function

    Public Function get_DevSyncOffset(ByRef piDev As Integer) As Integer Implements IQualProp.get_DevSyncOffset
        piDev = 0
        Return S_OK
    End Function
End Class

''' <summary>The Sample Grabber: a pass-through filter that can keep a copy of the last sample.</summary>
Public Class SampleGrabber
    Implements IBaseFilter, IStandInFilter, ISampleGrabber

    Private ReadOnly _core As New FilterCore
    Private bufferSamples As Boolean

    Public Sub New()
        _core.AddPin(PinDirection.Input, Guid.Empty, Guid.Empty)
        _core.AddPin(PinDirection.Output, Guid.Empty, Guid.Empty)
    End Sub

    Friend ReadOnly Property Core As FilterCore Implements IStandInFilter.Core
        Get
            Return _core
        End Get
    End Property

    ''' <summary>The input then accepts only this major type (Guid.Empty: any).</summary>
    Public Function SetMediaType(ByVal pType As AMMediaType) As Integer Implements ISampleGrabber.SetMediaType
        If pType Is Nothing Then
            Return E_POINTER
        End If
        Dim input As StandInPin = _core.Pins(0)
        If input.Peer IsNot Nothing Then
            Return VFW_E_ALREADY_CONNECTED
        End If
        input.MajorType = pType.majorType
        Return S_OK
    End Function

    Public Function SetBufferSamples(ByVal BufferThem As Boolean) As Integer Implements ISampleGrabber.SetBufferSamples
        bufferSamples = BufferThem
        Return S_OK
    End Function

    ''' <summary>No sample ever passes through, so none has been buffered yet.</summary>
    Public Function GetCurrentBuffer(ByRef pBufferSize As Integer, ByVal pBuffer As IntPtr) As Integer Implements ISampleGrabber.GetCurrentBuffer
        If Not bufferSamples Then
            Return E_INVALIDARG
        End If
        Return VFW_E_WRONG_STATE
    End Function
End Class

''' <summary>The WM ASF Writer, with the file it is to write. Nothing is written.</summary>
Friend Class AsfWriter
    Implements IBaseFilter, IStandInFilter, IFileSinkFilter

    Private ReadOnly _core As New FilterCore
    Friend ReadOnly FileName As String

    Friend Sub New(ByVal fileName As String)
        Me.FileName = fileName
        _core.AddPin(PinDirection.Input, Guid.Empty, MediaType.Video)
    End Sub

    Friend ReadOnly Property Core As FilterCore Implements IStandInFilter.Core
        Get
            Return _core
        End Get
    End Property
End Class
