' Builds and controls a DirectShow graph that captures audio from a named input device and plays
' it through a named or default audio renderer. A caller sets SelectedAudioDev and optionally
' SelectedAudioRender, then calls BuildTheGraph. That picks a CaptureAudio overload, which tears
' down the old graph, creates new interfaces, finds devices by friendly name and has the capture
' graph builder connect source to renderer. Play, Record and ChangePreviewState then run or stop
' that one graph and keep CurrentState in step. Graph events reach a window as WM_GRAPHNOTIFY
' messages, which that window must pass to Notify.
Option Strict Off
Option Explicit On 

Imports System.IO
Imports System
Imports DirectShowLib
Imports DirectShowLib.SES
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices.ComTypes
Imports System.Diagnostics
Imports System.Reflection
Imports CyUSB

Public Class DSAudioGraph


    'Windows message identifier.
    Public Const VIDEO_STREAM_CONFIG_CAPS As Int32 = 128
    ''' <summary>
    ''' Convert.ToInt32 with base 16 accepts the 0X prefix, so WM_APP is 32768 and WM_GRAPHNOTIFY
    ''' below is 32769.
    ''' </summary>
    Private WM_APP As Int32 = Convert.ToInt32("0X8000", 16)
    ''' <summary>
    ''' Public and writable. GetInterfaces registers the value it holds at build time, and Notify
    ''' compares incoming messages against the current value, so changing it between those calls
    ''' stops graph events from being recognised.
    ''' </summary>
    Public WM_GRAPHNOTIFY As Integer = WM_APP + &H1
    'how the current state of the graph
    Private _CurrentState As PlayState = PlayState.Stopped


    ' track which audio device is selected
    Private _SelectedAudioDev As String
    ''' <summary>
    ''' Empty means no specific renderer: BuildTheGraph then uses the one-argument CaptureAudio,
    ''' which adds a default audio renderer.
    ''' </summary>
    Private _SelectedAudioRenderer As String

    ' DirectShow interfaces
    Private VideoWindow As IVideoWindow = Nothing
    ''' <summary>
    ''' MediaControl, MediaEventEx, VideoWindow, FilterGraph and MediaControlRecorder are all
    ''' obtained in GetInterfaces by casting the one GraphBuilder object, so they all act on the
    ''' same graph.
    ''' </summary>
    Private MediaControl As IMediaControl = Nothing
    Private MediaEventEx As IMediaEventEx = Nothing
    Protected GraphBuilder As IGraphBuilder = Nothing
    Protected CaptureGraphBuilder As ICaptureGraphBuilder2 = Nothing
    Protected ConfigStreamCaps As IAMStreamConfig = Nothing
    ''' <summary>
    ''' Another cast of the same graph as MediaControl; Record uses it, so Record and Play start and
    ''' stop the same filters.
    ''' </summary>
    Private MediaControlRecorder As IMediaControl = Nothing
    ''' <summary>
    ''' DisconnectTheGraph needs this view of the graph for Disconnect and does nothing unless both
    ''' it and AudioSourceFilter are set.
    ''' </summary>
    Private FilterGraph As IFilterGraph2 = Nothing
    ''' <summary>
    ''' Set either by FindAudioRenderer on a name match or by CaptureAudio with a new default
    ''' renderer; closeinterfaces releases it and sets it to Nothing.
    ''' </summary>
    Protected AudioRendererFilter As IBaseFilter = Nothing
    ''' <summary>
    ''' Filled by FindAudioInput on a name match; DisconnectTheGraph uses it to find the output pin
    ''' to disconnect.
    ''' </summary>
    Protected AudioSourceFilter As IBaseFilter

    ''' <summary>
    ''' Window handle given to SetNotifyWindow in SeparatedWindow mode; the IntPtr constructor sets
    ''' it, the other two leave it IntPtr.Zero.
    ''' </summary>
    Dim Handle As System.IntPtr


    'Video source name and guid
    Protected _VideoSourceCLSID As Guid
    ''' <summary>
    ''' On a successful build this receives the audio capture device name, and its being non-empty
    ''' is one of the conditions isGraphBuilded checks.
    ''' </summary>
    Protected _VideoSourceFilterName As String

    ''' <summary>
    ''' Written by FindAudioInput as soon as a friendly name matches, before the bind, so it keeps
    ''' the matched device even if binding then failed.
    ''' </summary>
    Protected _AudioInputCLSID As Guid
    Protected _AudioInputName As String

    ''' <summary>
    ''' Written by FindAudioRenderer on a name match, in the same way as the input device fields
    ''' above.
    ''' </summary>
    Protected _AudioRendererCLSID As Guid
    Protected _AudioRendererName As String

    ' our running object table base
    Private rot As DsROTEntry = Nothing

    'This is the current VideoInfoHeader
    Protected VideoInfoHeader As VideoInfoHeader
    ''' <summary>
    ''' Used in PictureBox mode: GetInterfaces reads its Handle as the notify window, so it must be
    ''' set before a build in that mode.
    ''' </summary>
    Private _CapturePictureBox As System.Windows.Forms.PictureBox
    Private _OutputType As WindowType

    Public Event OnWindowSizeRequested(ByVal Sender As Object)
    ''' <summary>
    ''' Raised from the CurrentState setter, and only when the state actually changes.
    ''' </summary>
    Public Event OnGraphStateChanged(ByVal Sender As Object, ByVal GraphState As PlayState)
    ''' <summary>
    ''' Raised with True at the end of a successful CaptureAudio and with False at the start of each
    ''' closeinterfaces and DisconnectTheGraph call, so a rebuild fires False and then True.
    ''' </summary>
    Public Event OnGraphBuilded(ByVal Sender As Object, ByVal GraphIsBuilded As Boolean)

    Private Property CurrentState() As PlayState
        Get
            Return _CurrentState
        End Get
        Set(ByVal value As PlayState)
            ' The event fires before _CurrentState is assigned, so a handler that reads
            ' isGraphRunning still sees the previous state; the new one is only in the GraphState
            ' argument.
            If Not value = _CurrentState Then
                RaiseEvent OnGraphStateChanged(Me, value)
            End If
            _CurrentState = value
        End Set
    End Property


    ''' <summary>
    ''' Read by BuildTheGraph; CaptureAudio also writes it, so after a build it holds the name last
    ''' passed in.
    ''' </summary>
    Public Property SelectedAudioDev As String
        Get
            Return _SelectedAudioDev
        End Get
        Set(ByVal value As String)
            _SelectedAudioDev = value
        End Set
    End Property

    Public Property SelectedAudioRender As String
        Get
            Return _SelectedAudioRenderer
        End Get
        Set(ByVal value As String)
            _SelectedAudioRenderer = value
        End Set
    End Property

    Public ReadOnly Property VideoSourceFilterName() As String
        Get
            Return _VideoSourceFilterName
        End Get
    End Property

    Public ReadOnly Property SourceFilterCLSID() As Guid
        Get
            Return _VideoSourceCLSID
        End Get
    End Property

    Public ReadOnly Property AudioInputCLSID() As Guid
        Get
            Return _AudioInputCLSID
        End Get
    End Property

    Public ReadOnly Property AudioInputName() As String
        Get
            Return _AudioInputName
        End Get
    End Property
    Public ReadOnly Property isGraphBuilded() As Boolean
        Get
            ' A successful build sets VideoSourceFilterName to the device name; closeinterfaces and
            ' DisconnectTheGraph both set it to "", and then this returns False.
            If GraphBuilder Is Nothing OrElse CaptureGraphBuilder Is Nothing OrElse VideoWindow Is Nothing OrElse MediaControl Is Nothing OrElse MediaEventEx Is Nothing OrElse VideoSourceFilterName = "" Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property isGraphRunning() As Boolean
        Get
            ' Reflects the state this class last set, not a query of the graph itself.
            If _CurrentState = PlayState.Running Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Property CapturePictureBox() As System.Windows.Forms.PictureBox
        Get
            Return _CapturePictureBox
        End Get
        Set(ByVal value As System.Windows.Forms.PictureBox)
            _CapturePictureBox = value
        End Set
    End Property
    ''' <summary>
    ''' Read by GetInterfaces to choose the notify window, so a change takes effect at the next
    ''' build.
    ''' </summary>
    Public Property OutputType() As WindowType
        Get
            Return _OutputType
        End Get
        Set(ByVal value As WindowType)
            _OutputType = value
        End Set
    End Property

    ''' <summary>
    ''' The methods in this class move CurrentState only between Stopped and Running.
    ''' </summary>
    Public Enum PlayState
        Stopped
        Paused
        Running
        Init
    End Enum
    Public Enum WindowType
        SeparatedWindow
        PictureBox
    End Enum

    ''' <summary>
    ''' With this overload Handle stays zero and the picture box is unset, so in PictureBox mode
    ''' CapturePictureBox must be assigned before building.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal VideoOutput As WindowType)
        ' Set default state
        _OutputType = VideoOutput
        _SelectedAudioDev = ""
        _SelectedAudioRenderer = ""
    End Sub

    ''' <summary>
    ''' outputForm is only read, though passed ByRef; its value becomes the window that receives
    ''' graph event messages.
    ''' </summary>
    Public Sub New(ByVal name As String, ByRef outputForm As IntPtr)
        ' Set default state
        _OutputType = WindowType.SeparatedWindow
        'Set the handle of the new window for record
        Handle = outputForm
        CapturePictureBox = Nothing
        _SelectedAudioDev = ""
        _SelectedAudioRenderer = ""
    End Sub
    ''' <summary>
    ''' Handle is zeroed because PictureBox mode takes its notify window from the picture box's own
    ''' Handle in GetInterfaces.
    ''' </summary>
    Public Sub New(ByVal name As String, ByRef CaptureBox As System.Windows.Forms.PictureBox)
        ' Set default state
        _OutputType = WindowType.PictureBox
        Handle = IntPtr.Zero
        'PictureBox handle should be set where we actually want window that means in the function for playing the file and etc...
        CapturePictureBox = CaptureBox
        _SelectedAudioDev = ""
        _SelectedAudioRenderer = ""
    End Sub

    'here we cannot expect a parameter , it is not running before in place
    Public Function BuildTheGraph() As Boolean

        ' With no device chosen it returns False without touching any existing graph; otherwise
        ' whether a renderer name is set picks the overload.
        If _SelectedAudioDev = "" Then
            Return False
        End If
        If _SelectedAudioRenderer = "" Then
            Return CaptureAudio(_SelectedAudioDev)
        End If
        Return CaptureAudio(_SelectedAudioDev, _SelectedAudioRenderer)
    End Function

    ''' <summary>
    ''' Releases every graph interface, so a new BuildTheGraph is needed before the next Play.
    ''' </summary>
    Public Sub BreakTheGraph()
        'Break the graph
        Call closeinterfaces()
    End Sub


    ''' <summary>
    ''' Builds a fresh graph with the named input device feeding a new default audio renderer.
    ''' Example: if no input device has the friendly name FilterName, FindAudioInput returns
    ''' Nothing, the method returns False and the new interfaces stay in place, but isGraphBuilded
    ''' stays False because the source name was cleared.
    ''' </summary>
    Private Function CaptureAudio(ByVal FilterName As String) As Boolean
        Dim hr As Integer = 0
        Dim AudioRenderer As IBaseFilter = Nothing

        Try
            'I need to add the Audio Renderer , because we mean that when someone selects an input , he is going to listen from its sound card
            _SelectedAudioDev = FilterName
            ' Get DirectShow interfaces
            Call closeinterfaces()
            ' closeinterfaces has to run before GetInterfaces, which overwrites the same fields;
            ' it also raises OnGraphBuilded(False) even when nothing had been built.
            Call GetInterfaces()

            ' Attach the filter graph to the capture graph
            hr = Me.CaptureGraphBuilder.SetFiltergraph(Me.GraphBuilder)
            Debug.WriteLine("Attach the filter graph to the capture graph : " & DsError.GetErrorText(hr))
            ' SetFiltergraph must succeed before RenderStream, which adds and connects filters
            ' inside the graph attached here.
            DsError.ThrowExceptionForHR(hr)

            'Second thing is adding the Audio Source and Sound Card to Direct Show Filter
            If _SelectedAudioDev <> "" Then
                AudioSourceFilter = FindAudioInput(_SelectedAudioDev)
                If Not AudioSourceFilter Is Nothing Then
                    ' The source must be in the graph before RenderStream can connect from its
                    ' capture pin.
                    hr = Me.GraphBuilder.AddFilter(AudioSourceFilter, "Audio input")
                    DsError.ThrowExceptionForHR(hr)

                    ' A new renderer object on each build; closeinterfaces has already released
                    ' the previous one.
                    AudioRendererFilter = New DirectShowLib.AudioRender
                    hr = Me.GraphBuilder.AddFilter(AudioRendererFilter, "Audio Renderer")

                    ' Render the preview pin on the video capture filter
                    hr = CaptureGraphBuilder.RenderStream(PinCategory.Capture, MediaType.Audio, AudioSourceFilter, Nothing, AudioRendererFilter)
                    Debug.WriteLine("Render the preview pin on the video capture filter : " & DsError.GetErrorText(hr))
                    DsError.ThrowExceptionForHR(hr)
                    ' Setting the name last means isGraphBuilded turns True only after
                    ' RenderStream succeeded.
                    _VideoSourceFilterName = FilterName

                    RaiseEvent OnGraphBuilded(Me, True)
                    Return True
                End If
            End If
            Return False
        Catch ex As Exception
            ' Any failure above lands here: the user sees a message box, the method returns False,
            ' and the partly built graph stays in the fields until the next closeinterfaces.
            MessageBox.Show("An unrecoverable error has occurred." &
                            "With error : " & ex.ToString())
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Same build as the one-argument overload, but tries the named renderer first. Example: a
    ''' RendererName that no renderer device carries makes FindAudioRenderer return Nothing, so a
    ''' default renderer is created and added instead.
    ''' </summary>
    Private Function CaptureAudio(ByVal FilterName As String, ByVal RendererName As String) As Boolean
        Dim hr As Integer = 0
        Dim AudioRenderer As IBaseFilter = Nothing

        Try
            'I need to add the Audio Renderer , because we mean that when someone selects an input , he is going to listen from its sound card
            _SelectedAudioDev = FilterName
            ' Storing both names lets a later BuildTheGraph repeat this choice.
            _SelectedAudioRenderer = RendererName
            ' Get DirectShow interfaces
            Call closeinterfaces()
            Call GetInterfaces()

            ' Attach the filter graph to the capture graph
            hr = Me.CaptureGraphBuilder.SetFiltergraph(Me.GraphBuilder)
            Debug.WriteLine("Attach the filter graph to the capture graph : " & DsError.GetErrorText(hr))
            DsError.ThrowExceptionForHR(hr)

            'Second thing is adding the Audio Source and Sound Card to Direct Show Filter
            If _SelectedAudioDev <> "" Then
                AudioSourceFilter = FindAudioInput(_SelectedAudioDev)
                If Not AudioSourceFilter Is Nothing Then
                    hr = Me.GraphBuilder.AddFilter(AudioSourceFilter, "Audio input")
                    DsError.ThrowExceptionForHR(hr)
                    If _SelectedAudioRenderer <> "" Then
                        AudioRendererFilter = FindAudioRenderer(_SelectedAudioRenderer)
                        If Not AudioRendererFilter Is Nothing Then
                            hr = Me.GraphBuilder.AddFilter(AudioRendererFilter, "Audio Renderer")
                            DsError.ThrowExceptionForHR(hr)
                        End If
                    End If
                    ' AudioRendererFilter is Nothing here both when no renderer name was given and
                    ' when the lookup failed, since closeinterfaces cleared it earlier in this
                    ' method.
                    If AudioRendererFilter Is Nothing Then
                        AudioRendererFilter = New DirectShowLib.AudioRender
                        hr = Me.GraphBuilder.AddFilter(AudioRendererFilter, "Audio Renderer")
                        DsError.ThrowExceptionForHR(hr)
                    End If
                    ' Render the preview pin on the video capture filter
                    hr = CaptureGraphBuilder.RenderStream(PinCategory.Capture, MediaType.Audio, AudioSourceFilter, Nothing, AudioRendererFilter)
                    Debug.WriteLine("Render the preview pin on the video capture filter : " & DsError.GetErrorText(hr))
                    DsError.ThrowExceptionForHR(hr)
                    _VideoSourceFilterName = FilterName

                    RaiseEvent OnGraphBuilded(Me, True)
                    Return True
                End If
            End If
            Return False
        Catch ex As Exception
            MessageBox.Show("An unrecoverable error has occurred." &
                            "With error : " & ex.ToString())
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Play(True) registers the graph in the running object table and runs it; Play(False) stops
    ''' it. Both act only when CurrentState differs from the target, and any failure, including a
    ''' graph that was never built, ends in a message box with the state unchanged.
    ''' </summary>
    Public Sub Play(ByVal play As Boolean)
        Dim hr As Integer = 0

        Try
            If play = True Then
                If Not Me.CurrentState = PlayState.Running Then

                    ' Add our graph to the running object table, which will allow
                    ' the GraphEdit application to "spy" on our graph
                    If Not Me.rot Is Nothing Then
                        Me.rot.Dispose()
                        Me.rot = Nothing

                    End If
                    ' Any previous table entry is disposed first so the graph is registered once;
                    ' the entry lives until closeinterfaces, DisconnectTheGraph or the next
                    ' Play(True).
                    Me.rot = New DsROTEntry(Me.GraphBuilder)

                    ' Run is tried up to 10 times with no delay between tries, stopping at the
                    ' first call that does not throw. The last failure is shown by the catch below
                    ' and CurrentState stays unchanged.
                    Dim RUN_TRIES As Integer = 10
                    Dim SuccessedRUN As Boolean = False

                    Do
                        Try
                            hr = Me.MediaControl.Run
                            Debug.WriteLine("Start capturing video data : " & DsError.GetErrorText(hr))
                            DsError.ThrowExceptionForHR(hr)
                            SuccessedRUN = True
                        Catch ex As Exception
                            Debug.WriteLine("Start capturing video data exception: " + ex.Message)
                            ' Example trace: nine failures take RUN_TRIES from 10 down to 1; the
                            ' tenth attempt fails with RUN_TRIES equal to 1 and rethrows, so the
                            ' loop never ends with SuccessedRUN False.
                            If RUN_TRIES = 1 Then Throw
                            SuccessedRUN = False
                        End Try
                        RUN_TRIES -= 1
                    Loop While RUN_TRIES > 0 AndAlso Not SuccessedRUN
                    ' Reached only after a Run that did not throw, because a tenth failure leaves
                    ' the loop by the rethrow.
                    Me.CurrentState = PlayState.Running
                    Debug.WriteLine("The currentstate : " & Me.CurrentState.ToString)
                End If
            Else
                If Not Me.CurrentState = PlayState.Stopped Then
                    ' Stop the graph
                    hr = Me.MediaControl.Stop
                    Debug.WriteLine("Start capturing video data : " & DsError.GetErrorText(hr))
                    ' If Stop fails, the throw skips the state update, so CurrentState stays
                    ' Running.
                    DsError.ThrowExceptionForHR(hr)
                    Me.CurrentState = PlayState.Stopped
                    Debug.WriteLine("The currentstate : " & Me.CurrentState.ToString)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("An unrecoverable error has occurred." &
                            "With error : " & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Record drives the same graph as Play and shares CurrentState with it, so Record(True) after
    ''' Play(True) does nothing. Unlike Play it adds no table entry and does not retry Run.
    ''' </summary>
    Public Sub Record(ByVal play As Boolean)
        Dim hr As Integer = 0

        Try
            If play = True Then
                If Not Me.CurrentState = PlayState.Running Then
                    ' Start previewing video data
                    hr = Me.MediaControlRecorder.Run
                    Debug.WriteLine("Start capturing video data : " & DsError.GetErrorText(hr))
                    DsError.ThrowExceptionForHR(hr)
                    Me.CurrentState = PlayState.Running
                    Debug.WriteLine("The currentstate : " & Me.CurrentState.ToString)

                End If
            Else
                If Not Me.CurrentState = PlayState.Stopped Then

                    ' Stop previewing video data
                    hr = Me.MediaControlRecorder.Stop
                    Debug.WriteLine("Start capturing video data : " & DsError.GetErrorText(hr))
                    DsError.ThrowExceptionForHR(hr)
                    Me.CurrentState = PlayState.Stopped
                    Debug.WriteLine("The currentstate : " & Me.CurrentState.ToString)

                End If
            End If


        Catch ex As Exception
            MessageBox.Show("An unrecoverable error has occurred." &
                            "With error : " & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Returns a 2-by-N array: row 0 holds friendly names and row 1 the CLSID property of each
    ''' device, or Nothing when no device is found or enumeration fails.
    ''' </summary>
    Public Shared Function ListAudioCaptureDevice() As String(,)
        Dim ListAudio(,) As String = Nothing

        Try
            Dim Length As Integer = 0
            Dim AudioCapDevices As DsDevice() = DsDevice.GetDevicesOfCat(FilterCategory.AudioInputDevice)
            If Not AudioCapDevices Is Nothing Then
                For Each DevAudioIn As DsDevice In AudioCapDevices
                    If Not DevAudioIn Is Nothing Then
                        If Length = 0 Then
                            ' ReDim Preserve can only grow the last dimension, which is why
                            ' devices run along the second index. Example: with three devices the
                            ' array ends as (1, 2), and ListAudio(0, 1) is the second device's
                            ' name.
                            ReDim ListAudio(1, 0)
                        Else
                            ReDim Preserve ListAudio(1, Length)
                        End If
                        ListAudio(0, Length) = DevAudioIn.Name
                        ' Under Option Strict Off the property-bag value is converted to String
                        ' implicitly.
                        ListAudio(1, Length) = DevAudioIn.GetPropBagValue("CLSID")
                        Length += 1
                    End If
                Next
            End If
            Return ListAudio
        Catch ex As Exception
            MessageBox.Show("An unrecoverable error has occurred." &
                            "With error : " & ex.ToString())
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same layout as ListAudioCaptureDevice over the audio renderer category; the names in row 0
    ''' are what SelectedAudioRender and FindAudioRenderer match against.
    ''' </summary>
    Public Shared Function ListAudioRendererDevice() As String(,)
        Dim ListAudio(,) As String = Nothing

        Try
            Dim Length As Integer = 0
            Dim AudioRendererDevices As DsDevice() = DsDevice.GetDevicesOfCat(FilterCategory.AudioRendererCategory)
            If Not AudioRendererDevices Is Nothing Then
                For Each DevAudioOut As DsDevice In AudioRendererDevices
                    If Not DevAudioOut Is Nothing Then
                        If Length = 0 Then
                            ReDim ListAudio(1, 0)
                        Else
                            ReDim Preserve ListAudio(1, Length)
                        End If
                        ListAudio(0, Length) = DevAudioOut.Name
                        ListAudio(1, Length) = DevAudioOut.GetPropBagValue("CLSID")
                        Length += 1
                    End If
                Next
            End If
            Return ListAudio
        Catch ex As Exception
            MessageBox.Show("An unrecoverable error has occurred." &
                            "With error : " & ex.ToString())
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates the graph and the capture builder, takes the other interfaces as casts of the graph,
    ''' then routes graph events to a window as WM_GRAPHNOTIFY messages; CaptureAudio calls it right
    ''' after closeinterfaces.
    ''' </summary>
    Protected Sub GetInterfaces()
        Dim hr As Integer = 0
        ' Make a new filter graph
        Me.GraphBuilder = New DirectShowLib.FilterGraph

        ' Make a new CaptureGraphBuilder object
        Me.CaptureGraphBuilder = New CaptureGraphBuilder2

        ' Get the media control interface
        Me.MediaControl = DirectCast(GraphBuilder, IMediaControl)
        Me.MediaControlRecorder = DirectCast(GraphBuilder, IMediaControl)

        ' Get the video windowless window
        Me.VideoWindow = DirectCast(GraphBuilder, IVideoWindow)

        ' Get the event control interface
        Me.MediaEventEx = DirectCast(GraphBuilder, IMediaEventEx)

        ' The same graph as GraphBuilder, so DisconnectTheGraph reaches the pins the build connected.
        Me.FilterGraph = DirectCast(GraphBuilder, IFilterGraph2)

        If _OutputType = WindowType.PictureBox Then
            Dim capFilter As Type = Type.GetTypeFromCLSID(DShowNET.Clsid.SampleGrabber)
            Dim capFilterReal = Activator.CreateInstance(capFilter)

            ' In PictureBox mode the picture box's handle receives graph events, so
            ' _CapturePictureBox must be set by now.
            hr = MediaEventEx.SetNotifyWindow(_CapturePictureBox.Handle, WM_GRAPHNOTIFY, IntPtr.Zero)
            'This will cause the reciever to receive the messages
            DsError.ThrowExceptionForHR(hr)
            Debug.WriteLine("I started Sub Get interfaces , the result is : " & DsError.GetErrorText(hr))
        ElseIf _OutputType = WindowType.SeparatedWindow Then
            ' With Handle zero, as after the first constructor, no window is registered and no
            ' notification messages are posted.
            hr = MediaEventEx.SetNotifyWindow(Handle, WM_GRAPHNOTIFY, IntPtr.Zero)
            'This will cause the reciever to receive the messages
            DsError.ThrowExceptionForHR(hr)
            Debug.WriteLine("I started Sub Get interfaces , the result is : " & DsError.GetErrorText(hr))
        End If

    End Sub

    ''' <summary>
    ''' Enumerates audio input devices and binds the first whose friendly name equals FilterName. It
    ''' stores the result in AudioSourceFilter as well as returning it, and returns Nothing when no
    ''' device matches or on any error.
    ''' </summary>
    Public Overridable Function FindAudioInput(ByVal FilterName As String) As IBaseFilter
        Try
            Debug.WriteLine("Start the Sub FindAudioInput")
            Dim hr As Integer = 0
            Dim devices As IEnumMoniker = Nothing
            Dim moniker As IMoniker() = New IMoniker(0) {}
            Dim filter As Object = Nothing

            Dim devEnum As ICreateDevEnum = New CreateDevEnum
            ' CreateClassEnumerator returns S_FALSE with no enumerator when the category is empty;
            ' ThrowExceptionForHR does not throw for that success code, so the Nothing check below
            ' handles it.
            hr = devEnum.CreateClassEnumerator(FilterCategory.AudioInputDevice, devices, CDef.None)
            Debug.WriteLine("Create an enumerator for the audio capture devices : " & DsError.GetErrorText(hr))
            DsError.ThrowExceptionForHR(hr)
            Marshal.ReleaseComObject(devEnum)

            If devices Is Nothing Then
                Throw New ApplicationException("No Audio Input device was detected.\r\n\r\n" _
                 + "This sample requires a Audio Input device,\r\n" _
                 + "to be installed and working properly.  The sample will now close.")
            End If

            ' Next fetches one moniker per call and returns 0 only while one was fetched, so the
            ' loop stops at the first bound match or when the list ends.
            Dim bfound As Boolean = False

            ' Loop through each audio device moniker
            While (bfound = False) AndAlso (devices.Next(moniker.Length, moniker, IntPtr.Zero) = 0)
                ' Get the property bag interface from the moniker.

                Dim iid As Guid = GetType(IBaseFilter).GUID
                Dim propBagObj As Object = Nothing
                Dim propBag As IPropertyBag = Nothing
                Dim iidPropBag As Guid = GetType(IPropertyBag).GUID
                moniker(0).BindToStorage(Nothing, Nothing, iidPropBag, propBagObj)

                propBag = CType(propBagObj, IPropertyBag)
                If Not propBag Is Nothing Then
                    Dim Value As Object = ""
                    Dim Name As String = ""

                    'get the name of the filter
                    hr = propBag.Read("FriendlyName", Value, Nothing)
                    If hr <> 0 Then
                        Debug.WriteLine("Error in getting filter name : " & DsError.GetErrorText(hr))
                    End If
                    ' An exact match on the friendly name; among devices with the same name, the
                    ' first one that binds wins.
                    If CType(Value, String) = FilterName Then
                        _AudioInputName = FilterName
                        'get the clsid of filter
                        Value = ""
                        hr = propBag.Read("CLSID", Value, Nothing)
                        If hr <> 0 Then
                            Debug.WriteLine("Error in getting filter CLSID : " & DsError.GetErrorText(hr))
                        End If
                        ' Name and CLSID are recorded before binding, so they change even if
                        ' BindToObject then fails and the search moves on.
                        _AudioInputCLSID = New Guid(CType(Value, String))

                        ' Bind Moniker to a filter object
                        Try
                            moniker(0).BindToObject(Nothing, Nothing, iid, filter)
                            bfound = True

                        Catch e As Exception
                            Debug.WriteLine("Error in BindToObject : " & DsError.GetErrorText(hr))
                            bfound = False
                        End Try

                        If bfound Then
                            AudioSourceFilter = filter
                        End If
                    End If
                End If
                propBag = Nothing
                ' The property bag is released on every pass, whether or not the name matched; the
                ' moniker too, unless it matched (it is released below).
                Marshal.ReleaseComObject(propBagObj)
                ' The matched moniker is kept out of this release and freed once after the loop.
                If Not bfound Then
                    Marshal.ReleaseComObject(moniker(0))
                    moniker(0) = Nothing
                End If
            End While

            ' After a match moniker(0) still holds that moniker; after an exhausted list it is
            ' Nothing.
            If moniker(0) IsNot Nothing Then
                Marshal.ReleaseComObject(moniker(0))
            End If
            If devices IsNot Nothing Then
                Marshal.ReleaseComObject(devices)
            End If

            ' filter stays Nothing unless a bind succeeded.
            Return filter
        Catch ex As Exception
            MessageBox.Show("An unrecoverable error has occurred." &
                            "With error : " & ex.ToString())
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Same search as FindAudioInput over the audio renderer category, storing into
    ''' AudioRendererFilter and the renderer name and CLSID fields.
    ''' </summary>
    Public Overridable Function FindAudioRenderer(ByVal RendererName As String) As IBaseFilter
        Try
            Debug.WriteLine("Start the Sub FindAudioInput")
            Dim hr As Integer = 0
            Dim devices As IEnumMoniker = Nothing
            Dim moniker As IMoniker() = New IMoniker(0) {}
            Dim filter As Object = Nothing

            Dim devEnum As ICreateDevEnum = New CreateDevEnum
            hr = devEnum.CreateClassEnumerator(FilterCategory.AudioRendererCategory, devices, CDef.None)
            Debug.WriteLine("Create an enumerator for the audio capture devices : " & DsError.GetErrorText(hr))
            DsError.ThrowExceptionForHR(hr)
            Marshal.ReleaseComObject(devEnum)

            If devices Is Nothing Then
                Throw New ApplicationException("No Audio Input device was detected.\r\n\r\n" _
                 + "This sample requires a Audio Input device,\r\n" _
                 + "to be installed and working properly.  The sample will now close.")
            End If

            Dim bfound As Boolean = False

            ' Loop through each audio device moniker
            While (bfound = False) AndAlso (devices.Next(moniker.Length, moniker, IntPtr.Zero) = 0)
                ' Get the property bag interface from the moniker.

                Dim iid As Guid = GetType(IBaseFilter).GUID
                Dim propBagObj As Object = Nothing
                Dim propBag As IPropertyBag = Nothing
                Dim iidPropBag As Guid = GetType(IPropertyBag).GUID
                moniker(0).BindToStorage(Nothing, Nothing, iidPropBag, propBagObj)

                propBag = CType(propBagObj, IPropertyBag)
                If Not propBag Is Nothing Then
                    Dim Value As Object = ""
                    Dim Name As String = ""

                    'get the name of the filter
                    hr = propBag.Read("FriendlyName", Value, Nothing)
                    If hr <> 0 Then
                        Debug.WriteLine("Error in getting filter name : " & DsError.GetErrorText(hr))
                    End If
                    If CType(Value, String) = RendererName Then
                        ' The renderer's name and CLSID are kept apart from the capture device's.
                        _AudioRendererName = RendererName
                        'get the clsid of filter
                        Value = ""
                        hr = propBag.Read("CLSID", Value, Nothing)
                        If hr <> 0 Then
                            Debug.WriteLine("Error in getting filter CLSID : " & DsError.GetErrorText(hr))
                        End If
                        _AudioRendererCLSID = New Guid(CType(Value, String))

                        ' Bind Moniker to a filter object
                        Try
                            moniker(0).BindToObject(Nothing, Nothing, iid, filter)
                            bfound = True

                        Catch e As Exception
                            Debug.WriteLine("Error in BindToObject : " & DsError.GetErrorText(hr))
                            bfound = False
                        End Try

                        If bfound Then
                            ' Set here as well as by CaptureAudio from the return value; both hold
                            ' the same object.
                            AudioRendererFilter = filter
                        End If
                    End If
                End If
                propBag = Nothing
                Marshal.ReleaseComObject(propBagObj)
                If Not bfound Then
                    Marshal.ReleaseComObject(moniker(0))
                    moniker(0) = Nothing
                End If
            End While

            If moniker(0) IsNot Nothing Then
                Marshal.ReleaseComObject(moniker(0))
            End If
            If devices IsNot Nothing Then
                Marshal.ReleaseComObject(devices)
            End If

            Return filter
        Catch ex As Exception
            MessageBox.Show("An unrecoverable error has occurred." &
                            "With error : " & ex.ToString())
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Shared variant over video input devices: it matches and binds in the same way but records no
    ''' name or CLSID and sets no field, returning the filter only.
    ''' </summary>
    Public Shared Function FindCapDevice(ByVal FilterName As String) As IBaseFilter
        ' Bind Moniker to a filter object
        Try
            Debug.WriteLine("Start the Sub FindCaptureDevice")
            Dim hr As Integer = 0
            Dim devices As IEnumMoniker = Nothing
            Dim moniker As IMoniker() = New IMoniker(0) {}
            Dim filter As Object = Nothing


            Dim devEnum As ICreateDevEnum = New CreateDevEnum
            hr = devEnum.CreateClassEnumerator(FilterCategory.VideoInputDevice, devices, CDef.None)
            Debug.WriteLine("Create an enumerator for the video capture devices : " & DsError.GetErrorText(hr))
            DsError.ThrowExceptionForHR(hr)
            Marshal.ReleaseComObject(devEnum)

            If devices Is Nothing Then
                Throw New ApplicationException("No video capture device was detected.\r\n\r\n" _
                 + "This sample requires a video capture device, such as a USB WebCam,\r\n" _
                 + "to be installed and working properly.  The sample will now close.")
            End If

            Dim bfound As Boolean = False

            ' Loop through each moniker

            While (bfound = False) AndAlso (devices.Next(moniker.Length, moniker, IntPtr.Zero) = 0)
                ' Get the property bag interface from the moniker.

                Dim iid As Guid = GetType(IBaseFilter).GUID
                Dim propBagObj As Object = Nothing
                Dim propBag As IPropertyBag = Nothing
                Dim iidPropBag As Guid = GetType(IPropertyBag).GUID
                moniker(0).BindToStorage(Nothing, Nothing, iidPropBag, propBagObj)

                propBag = CType(propBagObj, IPropertyBag)
                If Not propBag Is Nothing Then
                    Dim Value As Object = ""
                    Dim Name As String = ""

                    'get the name of the filter
                    hr = propBag.Read("FriendlyName", Value, Nothing)
                    If hr <> 0 Then
                        Debug.WriteLine("Error in getting filter name : " & DsError.GetErrorText(hr))
                    End If
                    If CType(Value, String) = FilterName Then

                        ' Bind Moniker to a filter object
                        Try
                            moniker(0).BindToObject(Nothing, Nothing, iid, filter)
                            bfound = True

                        Catch e As Exception
                            Debug.WriteLine("Error in BindToObject : " & DsError.GetErrorText(hr))
                            bfound = False
                        End Try

                    End If
                End If
                propBag = Nothing
                Marshal.ReleaseComObject(propBagObj)
                If Not bfound Then
                    Marshal.ReleaseComObject(moniker(0))
                    moniker(0) = Nothing
                End If
            End While

            If moniker(0) IsNot Nothing Then
                Marshal.ReleaseComObject(moniker(0))
            End If
            If devices IsNot Nothing Then
                Marshal.ReleaseComObject(devices)
            End If

            Return filter
        Catch ex As Exception
            MessageBox.Show("An unrecoverable error has occurred." &
                            "With error : " & ex.ToString())
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Stops the graph and removes notifications and the table entry like closeinterfaces, but
    ''' keeps the graph objects and then disconnects the source filter's first output pin.
    ''' isGraphBuilded reads False afterwards because the name is cleared.
    ''' </summary>
    Public Overridable Sub DisconnectTheGraph()
        Dim hr As Integer = 0
        _VideoSourceFilterName = ""
        RaiseEvent OnGraphBuilded(Me, False)
        'If there might be in preview then stop
        If Not Me.MediaControl Is Nothing Then
            Me.MediaControl.StopWhenReady()
        End If
        Me.CurrentState = PlayState.Stopped
        If Not Me.MediaEventEx Is Nothing Then
            ' Relinquish ownership (IMPORTANT!)
            Me.MediaEventEx.SetNotifyWindow(IntPtr.Zero, WM_GRAPHNOTIFY, IntPtr.Zero)
        End If
        If Not Me.VideoWindow Is Nothing Then
            ' The return codes of these window calls are not checked.
            Me.VideoWindow.put_Visible(OABool.False)
            Me.VideoWindow.put_Owner(IntPtr.Zero)
        End If
        If Not Me.rot Is Nothing Then
            Me.rot.Dispose()
            Me.rot = Nothing
        End If

        ' If the source filter or FilterGraph is Nothing, as after closeinterfaces, no pin is
        ' touched.
        If Not AudioSourceFilter Is Nothing AndAlso Not Me.FilterGraph Is Nothing Then
            Dim AudioPin As IPin = Nothing
            ' Direction Output, no category or media type, any connection state, index 0: this
            ' asks for the first output pin on the source filter.
            hr = CaptureGraphBuilder.FindPin(AudioSourceFilter, PinDirection.Output, Nothing, Nothing, False, 0, AudioPin)
            Debug.WriteLine("FindPin of Syrilia audio to our graph : " & DsError.GetErrorText(hr))
            ' This throw is not caught inside this method, so a failed FindPin reaches the caller
            ' of DisconnectTheGraph. Only the pin is released here; closeinterfaces releases the rest.
            DsError.ThrowExceptionForHR(hr)
            Me.FilterGraph.Disconnect(AudioPin)
            Marshal.ReleaseComObject(AudioPin)
        Else
            Dim success As Boolean = True
        End If
    End Sub


    ''' <summary>
    ''' Each step is guarded for Nothing, so it can run when no graph was ever built, as
    ''' CaptureAudio does first. The order is stop, remove notifications and window ownership, drop
    ''' the table entry, then release COM references and set each field to Nothing, which makes
    ''' isGraphBuilded False.
    ''' </summary>
    Public Overridable Sub closeinterfaces()
        _VideoSourceFilterName = ""
        RaiseEvent OnGraphBuilded(Me, False)
        'If there might be in preview then stop
        If Not Me.MediaControl Is Nothing Then
            Me.MediaControl.StopWhenReady()
        End If
        ' Setting Stopped raises OnGraphStateChanged only if the graph was Running.
        Me.CurrentState = PlayState.Stopped
        If Not Me.MediaEventEx Is Nothing Then
            ' Relinquish ownership (IMPORTANT!)
            Me.MediaEventEx.SetNotifyWindow(IntPtr.Zero, WM_GRAPHNOTIFY, IntPtr.Zero)
        End If
        If Not Me.VideoWindow Is Nothing Then
            Me.VideoWindow.put_Visible(OABool.False)
            Me.VideoWindow.put_Owner(IntPtr.Zero)
        End If
        If Not Me.rot Is Nothing Then
            Me.rot.Dispose()
            Me.rot = Nothing
        End If

        If Not Me.FilterGraph Is Nothing Then
            Marshal.ReleaseComObject(FilterGraph)
            Me.FilterGraph = Nothing
        End If
        If Not Me.MediaControl Is Nothing Then
            Marshal.ReleaseComObject(MediaControl)
            Me.MediaControl = Nothing
        End If
        If Not Me.MediaEventEx Is Nothing Then
            Marshal.ReleaseComObject(MediaEventEx)
            Me.MediaEventEx = Nothing
        End If
        If Not Me.VideoWindow Is Nothing Then
            Marshal.ReleaseComObject(VideoWindow)
            Me.VideoWindow = Nothing
        End If
        If Not Me.GraphBuilder Is Nothing Then
            Marshal.ReleaseComObject(GraphBuilder)
            Me.GraphBuilder = Nothing
        End If
        If Not Me.CaptureGraphBuilder Is Nothing Then
            Marshal.ReleaseComObject(CaptureGraphBuilder)
            Me.CaptureGraphBuilder = Nothing
        End If
        If Not Me.ConfigStreamCaps Is Nothing Then
            Marshal.ReleaseComObject(ConfigStreamCaps)
            Me.ConfigStreamCaps = Nothing
        End If
        If Not Me.MediaControlRecorder Is Nothing Then
            Marshal.ReleaseComObject(MediaControlRecorder)
            Me.MediaControlRecorder = Nothing
        End If
        If Not Me.AudioRendererFilter Is Nothing Then
            Marshal.ReleaseComObject(AudioRendererFilter)
            Me.AudioRendererFilter = Nothing
        End If
        If Not Me.AudioSourceFilter Is Nothing Then
            Marshal.ReleaseComObject(AudioSourceFilter)
            Me.AudioSourceFilter = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Unlike Play, it does not check Run's result or touch the table entry, and it sets
    ''' CurrentState whatever the call returned. Stopping uses StopWhenReady and always sets
    ''' Stopped, even when already stopped.
    ''' </summary>
    Public Sub ChangePreviewState(ByVal showVideo As Boolean)
        ' If the media control interface isn't ready, don't call it
        Dim hr As Integer = 0
        If Me.MediaControl Is Nothing Then
            Debug.WriteLine("MediaControl is nothing")
            Return
        End If
        If showVideo Then
            'Start previewing data
            If Not Me.CurrentState = PlayState.Running Then
                Debug.WriteLine("Start previewing video data")
                ' Start previewing video data
                hr = Me.MediaControl.Run()
                Me.CurrentState = PlayState.Running
            End If
        Else

            ' Stop previewing video data
            Debug.WriteLine("Stop previewing video data")
            hr = Me.MediaControl.StopWhenReady()
            Me.CurrentState = PlayState.Stopped
        End If
    End Sub

    ''' <summary>
    ''' Drains every queued graph event with a zero timeout, so it never waits; event codes are not
    ''' acted on, only each event's parameters are freed. A failed FreeEventParams throws out
    ''' through Notify.
    ''' </summary>
    Private Sub HandleGraphEvent()
        Dim hr As Integer = 0
        Dim evCode As EventCode
        Dim evParam1 As IntPtr
        Dim evParam2 As IntPtr

        If Me.MediaEventEx Is Nothing Then
            Return
        End If

        ' GetEvent returns nonzero once the queue is empty, which ends the loop.
        While Me.MediaEventEx.GetEvent(evCode, evParam1, evParam2, 0) = 0

            ' Free memory associated with callback, since we're not using it
            hr = Me.MediaEventEx.FreeEventParams(evCode, evParam1, evParam2)
            DsError.ThrowExceptionForHR(hr)
        End While
    End Sub


    ''' <summary>
    ''' Takes a window message: WM_GRAPHNOTIFY triggers draining of graph events, and every message,
    ''' whatever its id, is then passed to the graph's video window while one exists.
    ''' </summary>
    Public Sub Notify(ByRef m As Message)
        Select Case m.Msg
            ' Check for Graph Events
            Case WM_GRAPHNOTIFY
                HandleGraphEvent()
        End Select
        ' Pass this message to the video window for
        ' notification of system changes
        If Not Me.VideoWindow Is Nothing Then
            ' VideoWindow is Nothing after closeinterfaces, so forwarding stops once the graph is
            ' released.
            Me.VideoWindow.NotifyOwnerMessage(m.HWnd, m.Msg, m.WParam, m.LParam)

        End If



    End Sub

End Class
