Namespace GENIE1080P

    ''' <summary>
    ''' Builds, runs and tears down a DirectShow graph that shows one video capture device in a PictureBox or in a
    ''' separate window, or records it to a file. It reads the device's video formats into VideoCapabilities and
    ''' applies the chosen one (SelectedCap) to the device. All COM objects of a graph live in the fields below and
    ''' are released by closeinterfaces.
    ''' </summary>
    Public Class DSVideoGraph

        Public Const VIDEO_STREAM_CONFIG_CAPS As Int32 = 128
        ''' <summary>
        ''' WM_APP + 2, one above the audio graph's message, so the window that receives both can tell them apart.
        ''' </summary>
        Private Const WM_GRAPHNOTIFY As Integer = &H8000 + &H2

        Private _CurrentState As PlayState = PlayState.Stopped

        ' DirectShow interfaces. MediaControl, MediaEventEx, VideoWindow, BasicVideo and MediaControlRecorder are
        ' casts of GraphBuilder; FrameGrabber, FileSink and AnalyzerProperties are casts of their filters.
        Private VideoWindow As DirectShowLib.IVideoWindow = Nothing
        Private MediaControl As DirectShowLib.IMediaControl = Nothing
        Private MediaEventEx As DirectShowLib.IMediaEventEx = Nothing
        Private BasicVideo As DirectShowLib.IBasicVideo = Nothing
        Private MediaControlRecorder As DirectShowLib.IMediaControl = Nothing
        Protected GraphBuilder As DirectShowLib.IGraphBuilder = Nothing
        Protected CaptureGraphBuilder As DirectShowLib.ICaptureGraphBuilder2 = Nothing
        Protected ConfigStreamCaps As DirectShowLib.IAMStreamConfig = Nothing
        Protected VideoSourceFilter As DirectShowLib.IBaseFilter = Nothing
        Protected AnalyzerFilter As DirectShowLib.IBaseFilter = Nothing
        Protected GrabberFilter As DirectShowLib.IBaseFilter = Nothing
        Protected VideoRendererFilter As DirectShowLib.IBaseFilter = Nothing
        Protected WriterFilter As DirectShowLib.IBaseFilter = Nothing
        Private FrameGrabber As DirectShowLib.ISampleGrabber = Nothing
        Private FileSink As DirectShowLib.IFileSinkFilter = Nothing
        Private AnalyzerProperties As ISourcePropertiesSyrilia = Nothing

        ' our running object table base
        Private rot As DirectShowLib.DsROTEntry = Nothing

        Private Handle As System.IntPtr
        Private _CapturePictureBox As System.Windows.Forms.PictureBox
        Private _OutputType As WindowType
        Private _UseAnalyzerFilter As Boolean

        'Video source name
        Protected _VideoSourceFilterName As String = ""

        Private _VideoCapabilities As VideoCapabilitiesDef()
        Private _SelectedCap As VideoCapabilitiesDef
        ''' <summary>The format the current graph was built with, to tell whether SelectedCap changed since.</summary>
        Private _AppliedCap As VideoCapabilitiesDef

        Public Event OnWindowSizeRequested(ByVal Sender As Object)
        Public Event OnGraphStateChanged(ByVal Sender As Object, ByVal GraphState As PlayState)
        Public Event OnGraphBuilded(ByVal Sender As Object, ByVal GraphIsBuilded As Boolean)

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
        ''' One video format of the device: subtype, frame size and the range of frame rates it allows, with the rate
        ''' to use (AvgFrameRate). Rates are in frames per second, rounded to 2 decimals.
        ''' </summary>
        Public Class VideoCapabilitiesDef
            Public subTypeName As String
            Public Width As Integer
            Public Height As Integer
            Public MinFrameRate As Double
            Public MaxFrameRate As Double
            Public AvgFrameRate As Single

            ''' <summary>Same format and range, whatever the rate chosen within it.</summary>
            Public Function Compare(ByVal other As VideoCapabilitiesDef) As Boolean
                If other Is Nothing Then
                    Return False
                End If
                Return subTypeName = other.subTypeName AndAlso Width = other.Width AndAlso Height = other.Height AndAlso
                    MinFrameRate = other.MinFrameRate AndAlso MaxFrameRate = other.MaxFrameRate
            End Function
        End Class

        ''' <summary>Width, Height and FrameRate; callers put -1 in the fields that are not known.</summary>
        Public Structure VideoFormat
            Public Width As Integer
            Public Height As Integer
            Public FrameRate As Double
        End Structure

        ''' <summary>The video renderer's IQualProp values; AverageFrameRate is in hundredths of a frame per second.</summary>
        Public Structure RendereringProp
            Public FramesDrawn As Integer
            Public FramesDropped As Integer
            Public AverageFrameRate As Integer
            Public Jitter As Integer
            Public SyncOffset As Integer
            Public DevSyncOffset As Integer
        End Structure

        Private Property CurrentState() As PlayState
            Get
                Return _CurrentState
            End Get
            Set(ByVal value As PlayState)
                ' The event fires before the field is written, as in DSAudioGraph. Setting the same value again
                ' raises nothing.
                If Not value = _CurrentState Then
                    RaiseEvent OnGraphStateChanged(Me, value)
                End If
                _CurrentState = value
            End Set
        End Property

        Public ReadOnly Property OutputType() As WindowType
            Get
                Return _OutputType
            End Get
        End Property

        ''' <summary>Read by the next BuildTheGraph or BuildRecorderGraph.</summary>
        Public Property UseAnalyzerFilter() As Boolean
            Get
                Return _UseAnalyzerFilter
            End Get
            Set(ByVal value As Boolean)
                _UseAnalyzerFilter = value
            End Set
        End Property

        Public ReadOnly Property isSyriliaAnalyserWorking() As Boolean
            Get
                Return AnalyzerProperties IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property isGraphBuilded() As Boolean
            Get
                If GraphBuilder Is Nothing OrElse CaptureGraphBuilder Is Nothing OrElse VideoWindow Is Nothing OrElse MediaControl Is Nothing OrElse MediaEventEx Is Nothing OrElse _VideoSourceFilterName = "" Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        Public ReadOnly Property isGraphRunning() As Boolean
            Get
                If _CurrentState = PlayState.Running Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>The device's video formats, filled by updatecap and by the builds; Nothing until then.</summary>
        Public ReadOnly Property VideoCapabilities() As VideoCapabilitiesDef()
            Get
                Return _VideoCapabilities
            End Get
        End Property

        ''' <summary>
        ''' After updatecap or a build, the device's current format (one of VideoCapabilities). The caller may set
        ''' another one and its AvgFrameRate; Play applies it.
        ''' </summary>
        Public Property SelectedCap() As VideoCapabilitiesDef
            Get
                Return _SelectedCap
            End Get
            Set(ByVal value As VideoCapabilitiesDef)
                _SelectedCap = value
            End Set
        End Property

        ''' <summary>Output into a separate window: the video window becomes a child of outputForm.</summary>
        Public Sub New(ByVal name As String, ByRef outputForm As IntPtr)
            _OutputType = WindowType.SeparatedWindow
            Handle = outputForm
            _CapturePictureBox = Nothing
        End Sub

        ''' <summary>Output into a PictureBox: the video window becomes a child of the box.</summary>
        Public Sub New(ByVal name As String, ByRef CaptureBox As System.Windows.Forms.PictureBox)
            _OutputType = WindowType.PictureBox
            Handle = IntPtr.Zero
            _CapturePictureBox = CaptureBox
        End Sub

        ''' <summary>
        ''' Rows: 0 the friendly name, 1 the CLSID string; one column per device. Nothing when there is no device.
        ''' </summary>
        Public Shared Function ListVideoCaptureDevice() As String(,)
            Dim ListVideo(,) As String = Nothing

            Try
                Dim Length As Integer = 0
                Dim VideoCapDevices As DirectShowLib.DsDevice() = DirectShowLib.DsDevice.GetDevicesOfCat(DirectShowLib.FilterCategory.VideoInputDevice)
                If Not VideoCapDevices Is Nothing Then
                    For Each DevVideoIn As DirectShowLib.DsDevice In VideoCapDevices
                        If Not DevVideoIn Is Nothing Then
                            If Length = 0 Then
                                ReDim ListVideo(1, 0)
                            Else
                                ReDim Preserve ListVideo(1, Length)
                            End If
                            ListVideo(0, Length) = DevVideoIn.Name
                            ListVideo(1, Length) = DevVideoIn.GetPropBagValue("CLSID")
                            Length += 1
                        End If
                    Next
                End If
                Return ListVideo
            Catch ex As Exception
                MessageBox.Show("An unrecoverable error has occurred." &
                                "With error : " & ex.ToString())
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Reads the video formats and the current format of the named device into VideoCapabilities and
        ''' SelectedCap, without building a graph to play. Nothing of it is kept: its objects are left to the
        ''' garbage collector, whose wrappers release them.
        ''' </summary>
        Public Function updatecap(ByVal FilterName As String) As Boolean
            Dim hr As Integer = 0
            Dim capGraph As DirectShowLib.IGraphBuilder = Nothing
            Dim capBuilder As DirectShowLib.ICaptureGraphBuilder2 = Nothing
            Dim source As DirectShowLib.IBaseFilter = Nothing
            Dim streamConfig As DirectShowLib.IAMStreamConfig = Nothing

            Try
                source = FindVideoInput(FilterName)
                If source Is Nothing Then
                    Return False
                End If
                capGraph = New DirectShowLib.FilterGraph
                capBuilder = New DirectShowLib.CaptureGraphBuilder2
                hr = capBuilder.SetFiltergraph(capGraph)
                DirectShowLib.DsError.ThrowExceptionForHR(hr)
                hr = capGraph.AddFilter(source, "Video Capture")
                DirectShowLib.DsError.ThrowExceptionForHR(hr)

                Dim o As Object = Nothing
                hr = capBuilder.FindInterface(DirectShowLib.PinCategory.Capture, DirectShowLib.MediaType.Video, source, GetType(DirectShowLib.IAMStreamConfig).GUID, o)
                Debug.WriteLine("Find the stream configuration of the capture pin : " & DirectShowLib.DsError.GetErrorText(hr))
                DirectShowLib.DsError.ThrowExceptionForHR(hr)
                streamConfig = CType(o, DirectShowLib.IAMStreamConfig)

                _SelectedCap = SelectCurrent(ReadCapabilities(streamConfig))
                Return True
            Catch ex As Exception
                MessageBox.Show("An unrecoverable error has occurred." &
                                "With error : " & ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Builds the preview graph of the named device: device, analyzer (when UseAnalyzerFilter is set), frame
        ''' grabber and video renderer, with the video window in the PictureBox or the given window. Fills
        ''' VideoCapabilities and SelectedCap; a SelectedCap already set on this object is applied to the device.
        ''' </summary>
        Public Function BuildTheGraph(ByVal FilterName As String) As Boolean
            Dim hr As Integer = 0

            Try
                Call closeinterfaces()
                Call GetInterfaces()

                VideoSourceFilter = FindVideoInput(FilterName)
                If VideoSourceFilter Is Nothing Then
                    ' The graph from GetInterfaces stays in place until the next closeinterfaces.
                    Return False
                End If
                hr = Me.GraphBuilder.AddFilter(VideoSourceFilter, "Video Capture")
                DirectShowLib.DsError.ThrowExceptionForHR(hr)
                Call ConfigureSource()
                Call AddAnalyzer()

                ' The grabber keeps a copy of the last frame, in the device's own format, for GrabAFrame.
                GrabberFilter = New DirectShowLib.SampleGrabber
                FrameGrabber = DirectCast(GrabberFilter, DirectShowLib.ISampleGrabber)
                Dim grabType As New DirectShowLib.AMMediaType
                grabType.majorType = DirectShowLib.MediaType.Video
                hr = FrameGrabber.SetMediaType(grabType)
                DirectShowLib.DsError.ThrowExceptionForHR(hr)
                hr = FrameGrabber.SetBufferSamples(True)
                DirectShowLib.DsError.ThrowExceptionForHR(hr)
                hr = Me.GraphBuilder.AddFilter(GrabberFilter, "Frame Grabber")
                DirectShowLib.DsError.ThrowExceptionForHR(hr)

                VideoRendererFilter = New DirectShowLib.VideoRendererDefault
                hr = Me.GraphBuilder.AddFilter(VideoRendererFilter, "Video Renderer")
                DirectShowLib.DsError.ThrowExceptionForHR(hr)

                ' Device (preview pin, or a Smart Tee on the capture pin), analyzer, grabber, then the renderer.
                hr = CaptureGraphBuilder.RenderStream(DirectShowLib.PinCategory.Preview, DirectShowLib.MediaType.Video, VideoSourceFilter, AnalyzerFilter, GrabberFilter)
                Debug.WriteLine("Render the preview pin on the video capture filter : " & DirectShowLib.DsError.GetErrorText(hr))
                DirectShowLib.DsError.ThrowExceptionForHR(hr)
                hr = CaptureGraphBuilder.RenderStream(Nothing, Nothing, GrabberFilter, Nothing, VideoRendererFilter)
                Debug.WriteLine("Render the frame grabber : " & DirectShowLib.DsError.GetErrorText(hr))
                DirectShowLib.DsError.ThrowExceptionForHR(hr)

                Call SetupVideoWindow()
                _VideoSourceFilterName = FilterName

                RaiseEvent OnGraphBuilded(Me, True)
                RaiseEvent OnWindowSizeRequested(Me)
                Return True
            Catch ex As Exception
                MessageBox.Show("An unrecoverable error has occurred." &
                                "With error : " & ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Builds a graph that writes the named device to FileName through the WM ASF Writer (a .wmv file, default
        ''' profile) and shows it in the video window. Record runs it.
        ''' </summary>
        Public Function BuildRecorderGraph(ByVal FilterName As String, ByVal FileName As String) As Boolean
            Dim hr As Integer = 0

            Try
                Call closeinterfaces()
                Call GetInterfaces()

                VideoSourceFilter = FindVideoInput(FilterName)
                If VideoSourceFilter Is Nothing Then
                    Return False
                End If
                hr = Me.GraphBuilder.AddFilter(VideoSourceFilter, "Video Capture")
                DirectShowLib.DsError.ThrowExceptionForHR(hr)
                Call ConfigureSource()
                Call AddAnalyzer()

                hr = CaptureGraphBuilder.SetOutputFileName(DirectShowLib.MediaSubType.Asf, FileName, WriterFilter, FileSink)
                Debug.WriteLine("Set the output file : " & DirectShowLib.DsError.GetErrorText(hr))
                DirectShowLib.DsError.ThrowExceptionForHR(hr)
                hr = CaptureGraphBuilder.RenderStream(DirectShowLib.PinCategory.Capture, DirectShowLib.MediaType.Video, VideoSourceFilter, AnalyzerFilter, WriterFilter)
                Debug.WriteLine("Render the capture pin to the file : " & DirectShowLib.DsError.GetErrorText(hr))
                DirectShowLib.DsError.ThrowExceptionForHR(hr)

                VideoRendererFilter = New DirectShowLib.VideoRendererDefault
                hr = Me.GraphBuilder.AddFilter(VideoRendererFilter, "Video Renderer")
                DirectShowLib.DsError.ThrowExceptionForHR(hr)
                hr = CaptureGraphBuilder.RenderStream(DirectShowLib.PinCategory.Preview, DirectShowLib.MediaType.Video, VideoSourceFilter, Nothing, VideoRendererFilter)
                Debug.WriteLine("Render the preview pin on the video capture filter : " & DirectShowLib.DsError.GetErrorText(hr))
                DirectShowLib.DsError.ThrowExceptionForHR(hr)

                Call SetupVideoWindow()
                MediaControlRecorder = DirectCast(GraphBuilder, DirectShowLib.IMediaControl)
                _VideoSourceFilterName = FilterName

                RaiseEvent OnGraphBuilded(Me, True)
                RaiseEvent OnWindowSizeRequested(Me)
                Return True
            Catch ex As Exception
                MessageBox.Show("An unrecoverable error has occurred." &
                                "With error : " & ex.ToString())
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Runs or stops the graph. Before it runs, a SelectedCap (or its AvgFrameRate) chosen after the build is
        ''' applied by building the graph again with it. Does nothing while no graph is built.
        ''' </summary>
        Public Sub Play(ByVal play As Boolean)
            Dim hr As Integer = 0

            Try
                If play = True Then
                    If Me.MediaControl Is Nothing Then
                        Return
                    End If
                    If Not Me.CurrentState = PlayState.Running Then
                        If _SelectedCap IsNot Nothing AndAlso Not IsApplied(_SelectedCap) Then
                            If Not BuildTheGraph(_VideoSourceFilterName) Then
                                Return
                            End If
                        End If

                        ' Add our graph to the running object table, which will allow
                        ' the GraphEdit application to "spy" on our graph
                        If Not Me.rot Is Nothing Then
                            Me.rot.Dispose()
                            Me.rot = Nothing
                        End If
                        Me.rot = New DirectShowLib.DsROTEntry(Me.GraphBuilder)

                        hr = Me.MediaControl.Run
                        Debug.WriteLine("Start capturing video data : " & DirectShowLib.DsError.GetErrorText(hr))
                        DirectShowLib.DsError.ThrowExceptionForHR(hr)
                        Me.CurrentState = PlayState.Running
                    End If
                Else
                    If Not Me.CurrentState = PlayState.Stopped AndAlso Not Me.MediaControl Is Nothing Then
                        ' Stop the graph
                        hr = Me.MediaControl.Stop
                        Debug.WriteLine("Stop capturing video data : " & DirectShowLib.DsError.GetErrorText(hr))
                        DirectShowLib.DsError.ThrowExceptionForHR(hr)
                        Me.CurrentState = PlayState.Stopped
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show("An unrecoverable error has occurred." &
                                "With error : " & ex.ToString())
            End Try
        End Sub

        ''' <summary>Runs or stops the graph of BuildRecorderGraph.</summary>
        Public Sub Record(ByVal play As Boolean)
            Dim hr As Integer = 0

            Try
                If play = True Then
                    If Not Me.CurrentState = PlayState.Running Then
                        hr = Me.MediaControlRecorder.Run
                        Debug.WriteLine("Start recording video data : " & DirectShowLib.DsError.GetErrorText(hr))
                        DirectShowLib.DsError.ThrowExceptionForHR(hr)
                        Me.CurrentState = PlayState.Running
                    End If
                Else
                    If Not Me.CurrentState = PlayState.Stopped Then
                        hr = Me.MediaControlRecorder.Stop
                        Debug.WriteLine("Stop recording video data : " & DirectShowLib.DsError.GetErrorText(hr))
                        DirectShowLib.DsError.ThrowExceptionForHR(hr)
                        Me.CurrentState = PlayState.Stopped
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show("An unrecoverable error has occurred." &
                                "With error : " & ex.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' Releases every graph interface; BuildTheGraph can build again afterwards.
        ''' </summary>
        Public Sub BreakTheGraph()
            Call closeinterfaces()
        End Sub

        ''' <summary>
        ''' Stops the graph and detaches it from its windows and the running object table, but keeps the COM objects
        ''' for closeinterfaces. Safe on an object that has no graph.
        ''' </summary>
        Public Sub DisconnectTheGraph()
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
                Me.VideoWindow.put_Visible(DirectShowLib.OABool.False)
                Me.VideoWindow.put_Owner(IntPtr.Zero)
            End If
            If Not Me.rot Is Nothing Then
                Me.rot.Dispose()
                Me.rot = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Stops the graph and releases its objects. Each field is set to Nothing, so a second call does nothing.
        ''' </summary>
        Public Sub closeinterfaces()
            Call DisconnectTheGraph()

            ' A cast shares the wrapper of its object, so only the objects themselves are released.
            Me.MediaControl = Nothing
            Me.MediaEventEx = Nothing
            Me.VideoWindow = Nothing
            Me.BasicVideo = Nothing
            Me.MediaControlRecorder = Nothing
            Me.FrameGrabber = Nothing
            Me.FileSink = Nothing
            Me.AnalyzerProperties = Nothing
            If Not Me.ConfigStreamCaps Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(ConfigStreamCaps)
                Me.ConfigStreamCaps = Nothing
            End If
            If Not Me.WriterFilter Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(WriterFilter)
                Me.WriterFilter = Nothing
            End If
            If Not Me.VideoRendererFilter Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(VideoRendererFilter)
                Me.VideoRendererFilter = Nothing
            End If
            If Not Me.GrabberFilter Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(GrabberFilter)
                Me.GrabberFilter = Nothing
            End If
            If Not Me.AnalyzerFilter Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(AnalyzerFilter)
                Me.AnalyzerFilter = Nothing
            End If
            If Not Me.VideoSourceFilter Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(VideoSourceFilter)
                Me.VideoSourceFilter = Nothing
            End If
            If Not Me.CaptureGraphBuilder Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(CaptureGraphBuilder)
                Me.CaptureGraphBuilder = Nothing
            End If
            If Not Me.GraphBuilder Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(GraphBuilder)
                Me.GraphBuilder = Nothing
            End If
        End Sub

        ''' <summary>
        ''' The owning form passes its window messages here: graph events are drained on WM_GRAPHNOTIFY, and every
        ''' message goes on to the video window. The message values are passed as they are, pointer-sized.
        ''' </summary>
        Public Sub Notify(ByRef m As Message)
            If m.Msg = WM_GRAPHNOTIFY Then
                HandleGraphEvent()
            End If
            If Not Me.VideoWindow Is Nothing Then
                Me.VideoWindow.NotifyOwnerMessage(m.HWnd, m.Msg, m.WParam, m.LParam)
            End If
        End Sub

        ''' <summary>Places the video window inside its owner window, in the owner's client coordinates.</summary>
        Public Sub VideoWindowResized(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
            If Not Me.VideoWindow Is Nothing Then
                Me.VideoWindow.SetWindowPosition(x, y, width, height)
            End If
        End Sub

        ''' <summary>The size and frame rate of the format the device delivers now.</summary>
        Public Function GetVideoResolution(ByRef f As VideoFormat) As Boolean
            Dim hr As Integer = 0
            If Me.ConfigStreamCaps Is Nothing Then
                Return False
            End If
            Try
                Dim mt As DirectShowLib.AMMediaType = Nothing
                hr = Me.ConfigStreamCaps.GetFormat(mt)
                If hr <> 0 Then
                    Return False
                End If
                Try
                    If mt.formatType <> DirectShowLib.FormatType.VideoInfo OrElse mt.formatPtr = IntPtr.Zero Then
                        Return False
                    End If
                    Dim vih As DirectShowLib.VideoInfoHeader = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(mt.formatPtr, GetType(DirectShowLib.VideoInfoHeader)), DirectShowLib.VideoInfoHeader)
                    f.Width = vih.BmiHeader.Width
                    f.Height = Math.Abs(vih.BmiHeader.Height)
                    f.FrameRate = FrameRateOf(vih.AvgTimePerFrame)
                    Return True
                Finally
                    DirectShowLib.DsUtils.FreeAMMediaType(mt)
                End Try
            Catch ex As Exception
                Debug.WriteLine("GetVideoResolution : " & ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The format the analyzer sees: Width and Height from GetFormat, FrameRate as GetFrameRate gives it. A field
        ''' the analyzer cannot give keeps the caller's value.
        ''' </summary>
        Public Function GetSyriliaAnalyzerResolution(ByRef f As VideoFormat) As Boolean
            Dim width As Long = 0
            Dim height As Long = 0
            Dim rate As Long = 0
            If AnalyzerProperties Is Nothing Then
                Return False
            End If
            Try
                If AnalyzerProperties.GetFormat(width, height) = HRESULT.S_OK Then
                    f.Width = CInt(width)
                    f.Height = CInt(height)
                End If
                If AnalyzerProperties.GetFrameRate(rate) = HRESULT.S_OK Then
                    f.FrameRate = rate
                End If
                Return True
            Catch ex As Exception
                Debug.WriteLine("GetSyriliaAnalyzerResolution : " & ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>The analyzer's presentation time stamps (100 ns units); a value it cannot give is left as is.</summary>
        Public Function GetSyriliaAnalyzerPTS(ByRef ptsStart As Long, ByRef ptsStop As Long) As Boolean
            Dim value As Long = 0
            If AnalyzerProperties Is Nothing Then
                Return False
            End If
            Try
                If AnalyzerProperties.GetPresentationTimeStampStart(value) = HRESULT.S_OK Then
                    ptsStart = value
                End If
                If AnalyzerProperties.GetPresentationTimeStampStop(value) = HRESULT.S_OK Then
                    ptsStop = value
                End If
                Return True
            Catch ex As Exception
                Debug.WriteLine("GetSyriliaAnalyzerPTS : " & ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>The video renderer's quality figures (IQualProp). False when there is no renderer or a call fails.</summary>
        Public Function GetRenderStatistics(ByRef r As RendereringProp) As Boolean
            Dim qualProp As DirectShowLib.IQualProp = TryCast(VideoRendererFilter, DirectShowLib.IQualProp)
            If qualProp Is Nothing Then
                Return False
            End If
            Try
                If qualProp.get_FramesDrawn(r.FramesDrawn) <> 0 Then Return False
                If qualProp.get_FramesDroppedInRenderer(r.FramesDropped) <> 0 Then Return False
                If qualProp.get_AvgFrameRate(r.AverageFrameRate) <> 0 Then Return False
                If qualProp.get_Jitter(r.Jitter) <> 0 Then Return False
                If qualProp.get_AvgSyncOffset(r.SyncOffset) <> 0 Then Return False
                If qualProp.get_DevSyncOffset(r.DevSyncOffset) <> 0 Then Return False
                Return True
            Catch ex As Exception
                Debug.WriteLine("GetRenderStatistics : " & ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' A copy of the last frame that passed the grabber, as the device delivered it (for example YUY2 bytes).
        ''' Nothing when there is none.
        ''' </summary>
        Public Function GrabAFrame() As Byte()
            Dim hr As Integer = 0
            Dim size As Integer = 0
            If FrameGrabber Is Nothing Then
                Return Nothing
            End If
            hr = FrameGrabber.GetCurrentBuffer(size, IntPtr.Zero)
            Debug.WriteLine("Size of the current frame : " & DirectShowLib.DsError.GetErrorText(hr))
            If hr <> 0 OrElse size <= 0 Then
                Return Nothing
            End If
            Dim buffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(size)
            Try
                hr = FrameGrabber.GetCurrentBuffer(size, buffer)
                If hr <> 0 Then
                    Return Nothing
                End If
                Dim frame(size - 1) As Byte
                System.Runtime.InteropServices.Marshal.Copy(buffer, frame, 0, size)
                Return frame
            Finally
                System.Runtime.InteropServices.Marshal.FreeCoTaskMem(buffer)
            End Try
        End Function

        ''' <summary>The picture the video renderer shows now, or Nothing when it has none.</summary>
        Public Function TakeAPicture3() As System.Drawing.Bitmap
            Dim hr As Integer = 0
            Dim size As Integer = 0
            If BasicVideo Is Nothing Then
                Return Nothing
            End If
            hr = BasicVideo.GetCurrentImage(size, IntPtr.Zero)
            Debug.WriteLine("Size of the current image : " & DirectShowLib.DsError.GetErrorText(hr))
            If hr <> 0 OrElse size <= 0 Then
                Return Nothing
            End If
            Dim dib As IntPtr = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(size)
            Try
                hr = BasicVideo.GetCurrentImage(size, dib)
                If hr <> 0 Then
                    Return Nothing
                End If
                Return BitmapFromDib(dib)
            Finally
                System.Runtime.InteropServices.Marshal.FreeCoTaskMem(dib)
            End Try
        End Function

        ''' <summary>
        ''' A packed DIB (BITMAPINFOHEADER, then the rows) as a Bitmap. The renderers give 24 or 32 bit RGB; another
        ''' depth gives Nothing.
        ''' </summary>
        Private Shared Function BitmapFromDib(ByVal dib As IntPtr) As System.Drawing.Bitmap
            Dim bmi As DirectShowLib.BitmapInfoHeader = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(dib, GetType(DirectShowLib.BitmapInfoHeader)), DirectShowLib.BitmapInfoHeader)
            Dim format As System.Drawing.Imaging.PixelFormat
            Select Case bmi.BitCount
                Case 24
                    format = System.Drawing.Imaging.PixelFormat.Format24bppRgb
                Case 32
                    format = System.Drawing.Imaging.PixelFormat.Format32bppRgb
                Case Else
                    Return Nothing
            End Select
            Dim width As Integer = bmi.Width
            Dim height As Integer = Math.Abs(bmi.Height)
            Dim stride As Integer = ((width * bmi.BitCount + 31) \ 32) * 4
            ' BI_BITFIELDS (3) puts three colour masks between the header and the rows.
            Dim bits As IntPtr = IntPtr.Add(dib, bmi.Size + If(bmi.Compression = 3, 12, 0))
            Dim img As New System.Drawing.Bitmap(width, height, format)
            Dim data As System.Drawing.Imaging.BitmapData = img.LockBits(New Rectangle(0, 0, width, height), System.Drawing.Imaging.ImageLockMode.WriteOnly, format)
            Dim row(stride - 1) As Byte
            For y As Integer = 0 To height - 1
                ' A positive height is a bottom-up DIB: its first row is the bottom of the picture.
                Dim source As Integer = If(bmi.Height > 0, height - 1 - y, y)
                System.Runtime.InteropServices.Marshal.Copy(IntPtr.Add(bits, source * stride), row, 0, stride)
                System.Runtime.InteropServices.Marshal.Copy(row, 0, IntPtr.Add(data.Scan0, y * data.Stride), Math.Min(stride, data.Stride))
            Next
            img.UnlockBits(data)
            Return img
        End Function

        ''' <summary>Makes the graph, its capture builder and its control interfaces, and sets where events go.</summary>
        Private Sub GetInterfaces()
            Dim hr As Integer = 0
            ' Make a new filter graph
            Me.GraphBuilder = New DirectShowLib.FilterGraph
            ' Make a new CaptureGraphBuilder object
            Me.CaptureGraphBuilder = New DirectShowLib.CaptureGraphBuilder2

            Me.MediaControl = DirectCast(GraphBuilder, DirectShowLib.IMediaControl)
            Me.VideoWindow = DirectCast(GraphBuilder, DirectShowLib.IVideoWindow)
            Me.BasicVideo = DirectCast(GraphBuilder, DirectShowLib.IBasicVideo)
            Me.MediaEventEx = DirectCast(GraphBuilder, DirectShowLib.IMediaEventEx)

            ' Graph events go to a window whose messages reach Notify: in PictureBox mode the form that holds the
            ' box (the box itself passes its messages to no one), otherwise the window given to the constructor.
            If _OutputType = WindowType.PictureBox Then
                hr = MediaEventEx.SetNotifyWindow(_CapturePictureBox.FindForm().Handle, WM_GRAPHNOTIFY, IntPtr.Zero)
            Else
                hr = MediaEventEx.SetNotifyWindow(Handle, WM_GRAPHNOTIFY, IntPtr.Zero)
            End If
            DirectShowLib.DsError.ThrowExceptionForHR(hr)

            ' Attach the filter graph to the capture graph
            hr = Me.CaptureGraphBuilder.SetFiltergraph(Me.GraphBuilder)
            Debug.WriteLine("Attach the filter graph to the capture graph : " & DirectShowLib.DsError.GetErrorText(hr))
            DirectShowLib.DsError.ThrowExceptionForHR(hr)
        End Sub

        ''' <summary>
        ''' Gets the capture pin's stream configuration and reads the device's formats. A SelectedCap set before
        ''' (the choice made after an earlier build) is applied to the device before its pins are connected;
        ''' otherwise SelectedCap becomes the device's current format.
        ''' </summary>
        Private Sub ConfigureSource()
            Dim hr As Integer = 0
            Dim o As Object = Nothing
            hr = CaptureGraphBuilder.FindInterface(DirectShowLib.PinCategory.Capture, DirectShowLib.MediaType.Video, VideoSourceFilter, GetType(DirectShowLib.IAMStreamConfig).GUID, o)
            Debug.WriteLine("Find the stream configuration of the capture pin : " & DirectShowLib.DsError.GetErrorText(hr))
            DirectShowLib.DsError.ThrowExceptionForHR(hr)
            ConfigStreamCaps = CType(o, DirectShowLib.IAMStreamConfig)

            Dim wanted As VideoCapabilitiesDef = _SelectedCap
            Dim current As VideoCapabilitiesDef = ReadCapabilities(ConfigStreamCaps)
            _SelectedCap = Nothing
            If wanted IsNot Nothing Then
                For Each cap As VideoCapabilitiesDef In _VideoCapabilities
                    If cap.Compare(wanted) Then
                        cap.AvgFrameRate = wanted.AvgFrameRate
                        ApplyCapability(ConfigStreamCaps, cap)
                        _SelectedCap = cap
                        Exit For
                    End If
                Next
            End If
            If _SelectedCap Is Nothing Then
                _SelectedCap = SelectCurrent(current)
            End If
            _AppliedCap = New VideoCapabilitiesDef
            _AppliedCap.subTypeName = _SelectedCap.subTypeName
            _AppliedCap.Width = _SelectedCap.Width
            _AppliedCap.Height = _SelectedCap.Height
            _AppliedCap.MinFrameRate = _SelectedCap.MinFrameRate
            _AppliedCap.MaxFrameRate = _SelectedCap.MaxFrameRate
            _AppliedCap.AvgFrameRate = _SelectedCap.AvgFrameRate
        End Sub

        Private Function IsApplied(ByVal cap As VideoCapabilitiesDef) As Boolean
            Return cap.Compare(_AppliedCap) AndAlso cap.AvgFrameRate = _AppliedCap.AvgFrameRate
        End Function

        ''' <summary>
        ''' Adds the SYRILIA analyzer when UseAnalyzerFilter is set. It is a registered DirectShow filter, found by its
        ''' CLSID among the DirectShow filters; when it is not installed the graph is built without it.
        ''' </summary>
        Private Sub AddAnalyzer()
            Dim hr As Integer = 0
            If Not _UseAnalyzerFilter Then
                Return
            End If
            AnalyzerFilter = FindAnalyzerFilter()
            If AnalyzerFilter Is Nothing Then
                Debug.WriteLine("The SYRILIA analyzer filter is not installed; the graph is built without it.")
                Return
            End If
            hr = Me.GraphBuilder.AddFilter(AnalyzerFilter, "SYRILIA Analyzer")
            DirectShowLib.DsError.ThrowExceptionForHR(hr)
            AnalyzerProperties = TryCast(AnalyzerFilter, ISourcePropertiesSyrilia)
        End Sub

        Private Sub SetupVideoWindow()
            Dim hr As Integer = 0
            Dim owner As IntPtr = Handle
            If _OutputType = WindowType.PictureBox Then
                owner = _CapturePictureBox.Handle
            End If
            hr = Me.VideoWindow.put_Owner(owner)
            DirectShowLib.DsError.ThrowExceptionForHR(hr)
            hr = Me.VideoWindow.put_WindowStyle(DirectShowLib.WindowStyle.Child Or DirectShowLib.WindowStyle.ClipChildren Or DirectShowLib.WindowStyle.ClipSiblings)
            DirectShowLib.DsError.ThrowExceptionForHR(hr)
            hr = Me.VideoWindow.put_Visible(DirectShowLib.OABool.True)
            DirectShowLib.DsError.ThrowExceptionForHR(hr)
        End Sub

        ''' <summary>The video input device with this friendly name, or Nothing.</summary>
        Private Shared Function FindVideoInput(ByVal FilterName As String) As DirectShowLib.IBaseFilter
            Dim filter As Object = Nothing
            Dim iid As Guid = GetType(DirectShowLib.IBaseFilter).GUID
            Dim devices As DirectShowLib.DsDevice() = DirectShowLib.DsDevice.GetDevicesOfCat(DirectShowLib.FilterCategory.VideoInputDevice)
            If devices Is Nothing Then
                Return Nothing
            End If
            For Each dev As DirectShowLib.DsDevice In devices
                If dev.Name = FilterName Then
                    dev.Mon.BindToObject(Nothing, Nothing, iid, filter)
                    Return CType(filter, DirectShowLib.IBaseFilter)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>The SYRILIA analyzer (CLSID_SYRILIAFilterAnalyzer) from the DirectShow filter list, or Nothing.</summary>
        Private Shared Function FindAnalyzerFilter() As DirectShowLib.IBaseFilter
            Dim filter As Object = Nothing
            Dim iid As Guid = GetType(DirectShowLib.IBaseFilter).GUID
            Dim filters As DirectShowLib.DsDevice() = DirectShowLib.DsDevice.GetDevicesOfCat(DirectShowLib.FilterCategory.LegacyAmFilterCategory)
            If filters Is Nothing Then
                Return Nothing
            End If
            For Each dev As DirectShowLib.DsDevice In filters
                Dim clsid As String = dev.GetPropBagValue("CLSID")
                If clsid IsNot Nothing AndAlso New Guid(clsid) = CLSID_SYRILIAFilterAnalyzer Then
                    dev.Mon.BindToObject(Nothing, Nothing, iid, filter)
                    Return CType(filter, DirectShowLib.IBaseFilter)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Fills VideoCapabilities with the device's VIDEOINFOHEADER formats and returns its current format (a new
        ''' object, whose range is its own rate).
        ''' </summary>
        Private Function ReadCapabilities(ByVal streamConfig As DirectShowLib.IAMStreamConfig) As VideoCapabilitiesDef
            Dim hr As Integer = 0
            Dim count As Integer = 0
            Dim size As Integer = 0
            hr = streamConfig.GetNumberOfCapabilities(count, size)
            DirectShowLib.DsError.ThrowExceptionForHR(hr)
            If size <> VIDEO_STREAM_CONFIG_CAPS Then
                Throw New ApplicationException("The capture pin does not describe video formats.")
            End If

            Dim caps As New List(Of VideoCapabilitiesDef)
            Dim capsPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(size)
            Try
                For i As Integer = 0 To count - 1
                    Dim mt As DirectShowLib.AMMediaType = Nothing
                    hr = streamConfig.GetStreamCaps(i, mt, capsPtr)
                    DirectShowLib.DsError.ThrowExceptionForHR(hr)
                    Try
                        ' Devices also list each format with a VIDEOINFOHEADER2; one entry per format is kept.
                        If mt.formatType = DirectShowLib.FormatType.VideoInfo AndAlso mt.formatPtr <> IntPtr.Zero Then
                            Dim scc As DirectShowLib.VideoStreamConfigCaps = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(capsPtr, GetType(DirectShowLib.VideoStreamConfigCaps)), DirectShowLib.VideoStreamConfigCaps)
                            Dim vih As DirectShowLib.VideoInfoHeader = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(mt.formatPtr, GetType(DirectShowLib.VideoInfoHeader)), DirectShowLib.VideoInfoHeader)
                            caps.Add(NewCapability(mt.subType, vih, scc))
                        End If
                    Finally
                        DirectShowLib.DsUtils.FreeAMMediaType(mt)
                    End Try
                Next
            Finally
                System.Runtime.InteropServices.Marshal.FreeCoTaskMem(capsPtr)
            End Try
            _VideoCapabilities = caps.ToArray()

            Dim current As DirectShowLib.AMMediaType = Nothing
            hr = streamConfig.GetFormat(current)
            DirectShowLib.DsError.ThrowExceptionForHR(hr)
            Try
                Dim vih As DirectShowLib.VideoInfoHeader = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(current.formatPtr, GetType(DirectShowLib.VideoInfoHeader)), DirectShowLib.VideoInfoHeader)
                Return NewCapability(current.subType, vih, Nothing)
            Finally
                DirectShowLib.DsUtils.FreeAMMediaType(current)
            End Try
        End Function

        ''' <summary>
        ''' The capability of VideoCapabilities that holds this format, with its AvgFrameRate set to the format's rate;
        ''' the format itself when none does.
        ''' </summary>
        Private Function SelectCurrent(ByVal current As VideoCapabilitiesDef) As VideoCapabilitiesDef
            For Each cap As VideoCapabilitiesDef In _VideoCapabilities
                If cap.subTypeName = current.subTypeName AndAlso cap.Width = current.Width AndAlso cap.Height = current.Height AndAlso
                    current.AvgFrameRate >= cap.MinFrameRate AndAlso current.AvgFrameRate <= cap.MaxFrameRate Then
                    cap.AvgFrameRate = current.AvgFrameRate
                    Return cap
                End If
            Next
            Return current
        End Function

        ''' <summary>
        ''' Sets the device to this capability at its AvgFrameRate: the device's own media type for it, with
        ''' AvgTimePerFrame = 1e7 / AvgFrameRate (kept inside the allowed frame intervals), through SetFormat.
        ''' </summary>
        Private Sub ApplyCapability(ByVal streamConfig As DirectShowLib.IAMStreamConfig, ByVal cap As VideoCapabilitiesDef)
            Dim hr As Integer = 0
            Dim count As Integer = 0
            Dim size As Integer = 0
            hr = streamConfig.GetNumberOfCapabilities(count, size)
            DirectShowLib.DsError.ThrowExceptionForHR(hr)

            Dim capsPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(size)
            Try
                For i As Integer = 0 To count - 1
                    Dim mt As DirectShowLib.AMMediaType = Nothing
                    hr = streamConfig.GetStreamCaps(i, mt, capsPtr)
                    DirectShowLib.DsError.ThrowExceptionForHR(hr)
                    Try
                        If mt.formatType = DirectShowLib.FormatType.VideoInfo AndAlso mt.formatPtr <> IntPtr.Zero Then
                            Dim scc As DirectShowLib.VideoStreamConfigCaps = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(capsPtr, GetType(DirectShowLib.VideoStreamConfigCaps)), DirectShowLib.VideoStreamConfigCaps)
                            Dim vih As DirectShowLib.VideoInfoHeader = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(mt.formatPtr, GetType(DirectShowLib.VideoInfoHeader)), DirectShowLib.VideoInfoHeader)
                            If NewCapability(mt.subType, vih, scc).Compare(cap) Then
                                If cap.AvgFrameRate > 0 Then
                                    Dim interval As Long = CLng(10000000.0 / cap.AvgFrameRate)
                                    If scc.MinFrameInterval > 0 Then
                                        interval = Math.Max(interval, scc.MinFrameInterval)
                                    End If
                                    If scc.MaxFrameInterval > 0 Then
                                        interval = Math.Min(interval, scc.MaxFrameInterval)
                                    End If
                                    vih.AvgTimePerFrame = interval
                                    System.Runtime.InteropServices.Marshal.StructureToPtr(vih, mt.formatPtr, False)
                                End If
                                hr = streamConfig.SetFormat(mt)
                                Debug.WriteLine("Set the capture format : " & DirectShowLib.DsError.GetErrorText(hr))
                                DirectShowLib.DsError.ThrowExceptionForHR(hr)
                                Return
                            End If
                        End If
                    Finally
                        DirectShowLib.DsUtils.FreeAMMediaType(mt)
                    End Try
                Next
            Finally
                System.Runtime.InteropServices.Marshal.FreeCoTaskMem(capsPtr)
            End Try
        End Sub

        ''' <summary>
        ''' A capability from a media type's VIDEOINFOHEADER and, when given, its VIDEO_STREAM_CONFIG_CAPS. Without
        ''' caps, or with a frame interval of 0, the range is the media type's own rate, so both ends stay finite.
        ''' </summary>
        Private Shared Function NewCapability(ByVal subType As Guid, ByVal vih As DirectShowLib.VideoInfoHeader, ByVal scc As DirectShowLib.VideoStreamConfigCaps) As VideoCapabilitiesDef
            Dim cap As New VideoCapabilitiesDef
            cap.subTypeName = SubTypeName(subType, vih.BmiHeader)
            cap.Width = vih.BmiHeader.Width
            cap.Height = Math.Abs(vih.BmiHeader.Height)
            cap.AvgFrameRate = CSng(FrameRateOf(vih.AvgTimePerFrame))
            cap.MinFrameRate = cap.AvgFrameRate
            cap.MaxFrameRate = cap.AvgFrameRate
            If scc IsNot Nothing Then
                If scc.MaxFrameInterval > 0 Then
                    cap.MinFrameRate = FrameRateOf(scc.MaxFrameInterval)
                End If
                If scc.MinFrameInterval > 0 Then
                    cap.MaxFrameRate = FrameRateOf(scc.MinFrameInterval)
                End If
            End If
            Return cap
        End Function

        ''' <summary>Frames per second from a frame interval in 100 ns units, rounded to 2 decimals; 0 for none.</summary>
        Private Shared Function FrameRateOf(ByVal frameInterval As Long) As Double
            If frameInterval <= 0 Then
                Return 0
            End If
            Return Math.Round(10000000.0 / frameInterval, 2)
        End Function

        ''' <summary>
        ''' The FourCC of a FourCC subtype (XXXXXXXX-0000-0010-8000-00AA00389B71, the code in the first four bytes),
        ''' for example "YUY2" or "MJPG"; "RGB" and the bit count for an uncompressed RGB one; else the GUID.
        ''' </summary>
        Private Shared Function SubTypeName(ByVal subType As Guid, ByVal bmi As DirectShowLib.BitmapInfoHeader) As String
            If subType.ToString().EndsWith("-0000-0010-8000-00aa00389b71") Then
                Return System.Text.Encoding.ASCII.GetString(subType.ToByteArray(), 0, 4).Trim()
            End If
            If bmi.Compression = 0 Then
                Return "RGB" & bmi.BitCount
            End If
            Return subType.ToString()
        End Function

        Private Sub HandleGraphEvent()
            Dim hr As Integer = 0
            Dim evCode As DirectShowLib.EventCode
            Dim evParam1 As IntPtr
            Dim evParam2 As IntPtr

            If Me.MediaEventEx Is Nothing Then
                Return
            End If

            ' A timeout of 0 makes GetEvent return at once when the queue is empty, so this drains pending events
            ' without blocking the UI thread.
            While Me.MediaEventEx.GetEvent(evCode, evParam1, evParam2, 0) = 0
                ' Free memory associated with callback, since we're not using it
                hr = Me.MediaEventEx.FreeEventParams(evCode, evParam1, evParam2)
                DirectShowLib.DsError.ThrowExceptionForHR(hr)
                If evCode = DirectShowLib.EventCode.VideoSizeChanged Then
                    RaiseEvent OnWindowSizeRequested(Me)
                End If
            End While
        End Sub

    End Class

End Namespace
