' Drives video and audio capture for a form with two independent video inputs and one audio graph,
' plus a few device-control actions. The graph1/graph2 fields hold each input's graph, which draws
' into its picture box or into an external frmVideo window. Selecting a device stores its filter
' name and calls updatecap, which tears down and rebuilds the graph. updatemenu then lists that
' graph's capabilities in the format combo. Choosing an entry runs getselectedformat, which writes
' the matching capability and frame rate back into the graph's SelectedCap. Graph state-change
' events lock or unlock the selection controls while a graph runs, and the remaining routines grab
' frames for a CRC or snapshot, record to a file, look for known USB device IDs, send DMA
' start/stop commands and pulse an FPGA register.
Imports ShellLib

Imports DirectShowLib
Imports VBLibraries.Utils
Imports CyUSB
Imports System.IO.File
Imports System.Math
Imports SPEAR.EndPoint.LatticeInOut
Imports SPEAR.EndPoint.SPEARConfiguration
Imports SPEAR.EndPoint.DCRelated
Imports SPEAR.EndPoint
Imports System.Threading.Thread
Imports SPEAR.Protocol
Imports SPEAR.IO
Imports VBLibraries
Imports System.Runtime.CompilerServices
Imports USB3Debugger.GENIE1080P


Partial Friend Class FrmMain
    Inherits System.Windows.Forms.Form

    ''SYRILIA USB PIDs
    ''' <summary>
    ''' All five IDs are matched as substrings of a device's PNP ID in IsGenie1080PPresent.
    ''' </summary>
    Public Const SYRILIA_DEXTERA_PNPID As String = "USB\VID_2997&PID_0001"
    Public Const SYRILIA_DEXTERA_2_PNPID As String = "USB\VID_2997&PID_0003"
    Public Const SYRILIA_DEXTERA_4K As String = "USB\VID_2997&PID_0004"


    ''' <summary>
    ''' Rebuilds or reuses graph1 for the device named in SelectedVideoFilterName. An empty name
    ''' means no device is chosen, and the method then leaves everything untouched. The old graph is
    ''' broken first, so its previous connections are gone before graph1.updatecap connects the new
    ''' device.
    ''' </summary>
    Private Sub updatecap()

        If SelectedVideoFilterName = "" Then
            Return
        End If


        If graph1 IsNot Nothing Then
            graph1.BreakTheGraph()
        End If

        ' A new graph is created when none exists or the current one has PictureBox output. Its
        ' target is pbxCapture, or the external form's handle when cbxExternalWindow is checked.
        ' Any other output type keeps the broken graph object as it is.
        If graph1 Is Nothing OrElse (graph1.OutputType = DSVideoGraph.WindowType.PictureBox AndAlso Not cbxExternalWindow.Checked) OrElse (graph1.OutputType = DSVideoGraph.WindowType.PictureBox AndAlso cbxExternalWindow.Checked) Then
            ' The external form is created on first use. When switching back to the embedded
            ' picture box it is only hidden, not disposed, so later calls reuse the same window.
            If form1 Is Nothing AndAlso cbxExternalWindow.Checked Then
                form1 = New frmVideo
                form1.Text = "Video"
            ElseIf form1 IsNot Nothing AndAlso Not cbxExternalWindow.Checked Then
                form1.Hide()
            End If


            If Not cbxExternalWindow.Checked Then


                graph1 = New DSVideoGraph("SYRILIA", pbxCapture)

            Else
                graph1 = New DSVideoGraph("SYRILIA", form1.Handle)

            End If

        End If

        graph1.updatecap(SelectedVideoFilterName)
        getselectedformat() ' to update over selected format on graph which can differ from menu
    End Sub

    ''' <summary>
    ''' Same sequence as updatecap, applied to the second input: graph2, SelectedVideoFilterName2,
    ''' pbxCapture2, form2 and cbxExternalWindow2.
    ''' </summary>
    Private Sub updatecap2()

        If SelectedVideoFilterName2 = "" Then
            Return
        End If


        If graph2 IsNot Nothing Then
            graph2.BreakTheGraph()
        End If

        If graph2 Is Nothing OrElse (graph2.OutputType = DSVideoGraph.WindowType.PictureBox AndAlso Not cbxExternalWindow2.Checked) OrElse (graph2.OutputType = DSVideoGraph.WindowType.PictureBox AndAlso cbxExternalWindow2.Checked) Then
            If form2 Is Nothing AndAlso cbxExternalWindow2.Checked Then
                form2 = New frmVideo
                form2.Text = "Video"
            ElseIf form2 IsNot Nothing AndAlso Not cbxExternalWindow2.Checked Then
                form2.Hide()
            End If


            If Not cbxExternalWindow2.Checked Then


                graph2 = New DSVideoGraph("SYRILIA", pbxCapture2)

            Else
                graph2 = New DSVideoGraph("SYRILIA", form2.Handle)

            End If

        End If

        graph2.updatecap(SelectedVideoFilterName2)
        getselectedformat2() ' to update over selected format on graph which can differ from menu
    End Sub

    ''' <summary>
    ''' Returns False when no device is selected. Otherwise it returns whatever
    ''' graph1.BuildRecorderGraph reports for writing to Filename.
    ''' </summary>
    Private Function BuildRecorderGraph(Filename As String) As Boolean
        If SelectedVideoFilterName = "" Then
            Return False
        End If

        If graph1 IsNot Nothing Then
            graph1.BreakTheGraph()
            ' Clearing graph1 here means the check below always passes. Recording therefore always
            ' starts from a newly created graph rather than a reused one.
            graph1 = Nothing
        End If

        If graph1 Is Nothing OrElse (graph1.OutputType = DSVideoGraph.WindowType.PictureBox AndAlso Not cbxExternalWindow.Checked) OrElse (graph1.OutputType = DSVideoGraph.WindowType.PictureBox AndAlso cbxExternalWindow.Checked) Then
            If form1 Is Nothing AndAlso cbxExternalWindow.Checked Then
                form1 = New frmVideo
                form1.Text = "Video"
            ElseIf form1 IsNot Nothing AndAlso Not cbxExternalWindow.Checked Then
                form1.Hide()
            End If


            If Not cbxExternalWindow.Checked Then


                graph1 = New DSVideoGraph("SYRILIA", pbxCapture)

            Else
                graph1 = New DSVideoGraph("SYRILIA", form1.Handle)

            End If

        End If

        ' Copied onto the new graph before it is built, so the checkbox state applies to this
        ' recorder graph.
        graph1.UseAnalyzerFilter = cbxUseanalyser.Checked

        Return graph1.BuildRecorderGraph(SelectedVideoFilterName, Filename)

    End Function

    ''' <summary>
    ''' Running=True builds the graph and starts it; False only stops an existing graph without
    ''' tearing it down. Exceptions are shown in a message box rather than propagated, so callers
    ''' carry on after a failure.
    ''' </summary>
    Private Sub PlayVideo(Running As Boolean)
        Try
            If Running Then
                BuildVideoGraph() ' Build Grahp
                If graph1 IsNot Nothing Then graph1.Play(True)

            Else ' Stop the playing
                If graph1 IsNot Nothing Then graph1.Play(False)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub


    Private Sub PlayVideo2(Running As Boolean)
        Try
            If Running Then
                BuildVideoGraph2() ' Build Grahp
                If graph2 IsNot Nothing Then graph2.Play(True)

            Else ' Stop the playing
                If graph2 IsNot Nothing Then graph2.Play(False)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub PlayAudio(Running As Boolean)
        Try
            If Running Then
                BuildAudioGraph() ' Build Grahp
                If graphAudio IsNot Nothing Then graphAudio.Play(True)
            Else
                If graphAudio IsNot Nothing Then graphAudio.Play(False)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Starts or stops recording on graph1. Exceptions are reported in a message box, as in
    ''' PlayVideo.
    ''' </summary>
    Private Sub Record(Running As Boolean, Filename As String)
        Try
            If Running Then

                BuildRecorderGraph(Filename) ' Build Grahp
                If graph1 IsNot Nothing Then graph1.Record(True)

            Else ' Stop the playing
                If graph1 IsNot Nothing Then graph1.Record(False)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Full start sequence for input 1: build and play, then refresh the format list from the new
    ''' graph. After that it either attaches graph1 to the external window when that option is
    ''' checked, or detaches and hides the window.
    ''' </summary>
    Private Sub PlayVideo()
        BuildVideoGraph()

        PlayVideo(True)
        updatemenu()

        ' DSGraph links the external window to the graph. It is set to Nothing before hiding, so
        ' the hidden window holds no reference to a graph.
        If form1 IsNot Nothing AndAlso cbxExternalWindow.Checked Then
            form1.DSGraph = graph1
            form1.Show()
        ElseIf form1 IsNot Nothing AndAlso Not cbxExternalWindow.Checked Then
            form1.DSGraph = Nothing
            form1.Hide()

        End If


    End Sub

    Private Sub PlayVideo2()
        BuildVideoGraph2()

        PlayVideo2(True)
        updatemenu2()

        If form2 IsNot Nothing AndAlso cbxExternalWindow2.Checked Then
            form2.DSGraph = graph2
            form2.Show()
        ElseIf form2 IsNot Nothing AndAlso Not cbxExternalWindow2.Checked Then
            form2.DSGraph = Nothing
            form2.Hide()

        End If


    End Sub

    Private Sub PlayAudio()
        BuildAudioGraph()
        PlayAudio(True)
    End Sub

    ''' <summary>
    ''' Asks for an output path, starts recording to it, then waits on the modal DlgWaitCapture
    ''' dialog. Only after that dialog closes is the graph stopped and disconnected. Cancelling the
    ''' save dialog starts nothing.
    ''' </summary>
    Private Sub Record()

        Dim fileD As New SaveFileDialog
        fileD.FileName = "capture.wmv"
        fileD.Title = "Save video as..."
        fileD.Filter = "Bitmap file (*.wmv)|*.wmv"
        fileD.FilterIndex = 1
        If fileD.ShowDialog = Windows.Forms.DialogResult.OK Then
            Record(True, fileD.FileName)
            Dim res = DlgWaitCapture.ShowDialog
            ' Stops the recording graph, since graph1 holds the recorder built by
            ' BuildRecorderGraph.
            PlayVideo(False)
            If graph1 IsNot Nothing Then graph1.DisconnectTheGraph()

        End If


    End Sub

    '-----------------------Stop video capture---------------
    Private Sub StopVideoCapture()
        ' Stops first, then detaches the external window, then disconnects. The graph is therefore
        ' no longer running when its connections are removed.
        PlayVideo(False)
        If form1 IsNot Nothing Then
            form1.DSGraph = Nothing
            form1.Hide()
        End If


        If graph1 IsNot Nothing Then graph1.DisconnectTheGraph()

    End Sub

    ''' <summary>
    ''' Same stop order as StopVideoCapture, applied to the second input and its window.
    ''' </summary>
    Private Sub StopVideoCapture2()
        PlayVideo2(False)
        If form2 IsNot Nothing Then
            form2.DSGraph = Nothing
            form2.Hide()
        End If

        If graph2 IsNot Nothing Then graph2.DisconnectTheGraph()
    End Sub

    '-----------------------Stop audio capture---------------
    Private Sub StopAudioCapture()
        ' The audio graph has no external window, so stopping is just stop followed by disconnect.
        PlayAudio(False)
        If graphAudio IsNot Nothing Then graphAudio.DisconnectTheGraph()

    End Sub

    '------------------- snapshot
    Private Sub TakeASnapshot()

        ' Snapshots come from input 1 only; nothing happens when graph1 has not been created.
        If graph1 IsNot Nothing Then

            ' The frame is grabbed before the save dialog opens, so the file holds the picture
            ' from the moment of the request. Cancelling the dialog discards it.
            Dim img = graph1.TakeAPicture3

            Dim fileD As New SaveFileDialog
            fileD.FileName = "Snapshot.bmp"
            fileD.Title = "Save Image as..."
            fileD.Filter = "Bitmap file (*.bmp)|*.bmp"
            fileD.FilterIndex = 1
            If fileD.ShowDialog = Windows.Forms.DialogResult.OK Then
                img.Save(fileD.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
            End If

        End If

    End Sub

    Private Sub ComputeCRC16()
        ' Controls are disabled for the whole grab-and-compute step and re-enabled in the Finally
        ' block. Even an exception therefore leaves the form usable.
        EnableControl(False)
        Try


            Try
                ' Grab a frame and computes its CRC-16
                Dim CRC As UShort = 0
                Dim sText As String = ""
                If ComputeCRC(CRC) Then
                    ' X4 pads to four uppercase hex digits; for example, a CRC of 4660 is shown as
                    ' "CRC-16 = 0x1234".
                    sText = String.Format("CRC-16 = 0x{0:X4}", CRC)
                Else
                    ' ComputeCRC already shows its own error box on failure, so the user sees that
                    ' box and then this "ERROR" message.
                    sText = "ERROR"
                End If
                MsgBox(sText)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        Finally
            EnableControl(True)
        End Try
    End Sub

    ''' <summary>
    ''' Subscribed to the build event but takes no action.
    ''' </summary>
    Private Sub graph1_OnGraphBuilded(Sender As Object, GraphIsBuilded As Boolean) Handles graph1.OnGraphBuilded

    End Sub

    Private Sub graph1_OnGraphStateChanged(Sender As Object, GraphState As DSVideoGraph.PlayState) Handles graph1.OnGraphStateChanged
        ' While graph1 runs, the play, refresh, device, format, frame-rate and external-window
        ' controls are locked, so the running graph's settings cannot change. Any other state
        ' unlocks them and disables Stop.
        If GraphState = DSVideoGraph.PlayState.Running Then
            btnPlay.Enabled = False
            cbxExternalWindow.Enabled = False
            btnRefresh.Enabled = False
            btnStop.Enabled = True
            cbxDevice.Enabled = False
            cbxCaps.Enabled = False
            enableComboBox(cbxFrameRate, False)


        Else
            btnPlay.Enabled = True
            cbxExternalWindow.Enabled = True
            btnRefresh.Enabled = True
            btnStop.Enabled = False
            cbxDevice.Enabled = True
            cbxCaps.Enabled = True
            enableComboBox(cbxFrameRate, True)

        End If
    End Sub

    Private Sub graphAudio_OnGraphStateChanged(Sender As Object, GraphState As DSAudioGraph.PlayState) Handles graphAudio.OnGraphStateChanged
        ' Same locking for the audio graph's play/stop buttons and its device and renderer
        ' selections.
        If GraphState = DSAudioGraph.PlayState.Running Then

            bntPlayAudio.Enabled = False
            btnStopAudio.Enabled = True
            cbxAudioDevice.Enabled = False
            cbxAudioRender.Enabled = False


        Else
            bntPlayAudio.Enabled = True
            btnStopAudio.Enabled = False
            cbxAudioDevice.Enabled = True
            cbxAudioRender.Enabled = True

        End If

    End Sub

    Private Sub graph1_OnWindowSizeRequested(Sender As Object) Handles graph1.OnWindowSizeRequested
        If graph1 IsNot Nothing Then
            ' The video is fitted to the picture box's client area, which excludes its border.
            graph1.VideoWindowResized(pbxCapture.Location.X, pbxCapture.Location.Y, pbxCapture.ClientSize.Width, pbxCapture.ClientSize.Height)
        End If
    End Sub

    Private Sub graph2_OnGraphStateChanged(Sender As Object, GraphState As DSVideoGraph.PlayState) Handles graph2.OnGraphStateChanged
        ' btnRefresh is also toggled by graph1's handler, so its state follows whichever graph
        ' changed state last. No external-window checkbox is locked for this input.
        If GraphState = DSVideoGraph.PlayState.Running Then
            btnPlay2.Enabled = False

            btnRefresh.Enabled = False
            btnStop2.Enabled = True
            cbxDevice2.Enabled = False
            cbxCaps2.Enabled = False
            enableComboBox(cbxFrameRate2, False)


        Else
            btnPlay2.Enabled = True

            btnRefresh.Enabled = True

            btnStop2.Enabled = False
            cbxDevice2.Enabled = True
            cbxCaps2.Enabled = True
            enableComboBox(cbxFrameRate2, True)

        End If
    End Sub

    Private Sub graph2_OnWindowSizeRequested(Sender As Object) Handles graph2.OnWindowSizeRequested
        If graph2 IsNot Nothing Then
            ' Uses the picture box's full Width and Height, border included, unlike the client
            ' size used for graph1.
            graph2.VideoWindowResized(pbxCapture2.Location.X, pbxCapture2.Location.Y, pbxCapture2.Width, pbxCapture2.Height)
        End If
    End Sub

    ''' <summary>
    ''' Returns True and sets CRC only when graph1 is running and a frame was grabbed. On every
    ''' failure path CRC keeps its incoming value and an error box has already been shown.
    ''' Exceptions become False.
    ''' </summary>
    Function ComputeCRC(ByRef CRC As UShort) As Boolean
        Try
            Dim buffer() As Byte = Nothing
            ' Try grabing a frame
            If graph1 Is Nothing OrElse (Not graph1.isGraphRunning) Then
                MsgBox("Error: Graph for input 1 is not running!", MsgBoxStyle.Critical, "Error")
                Return False
            Else
                If graph1 IsNot Nothing AndAlso graph1.isGraphRunning Then buffer = graph1.GrabAFrame()
            End If

            ' A grabbed buffer shorter than 60000 bytes is treated as a failed capture, the same
            ' as no buffer at all.
            If buffer Is Nothing OrElse buffer.Length < 60000 Then
                MsgBox("Error: Failed to capture a frame!", MsgBoxStyle.Critical, "Error")
                Return False
            End If

            ' Computes CRC
            CRC = CRC_16.ComputeCRC(buffer)

            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        End Try
    End Function

    '----------Selection of the video format----------

    Private Sub cbxDevice_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbxDevice.SelectedIndexChanged
        ' The name must be stored before updatecap reads it. Then the old graph is broken, the
        ' graph rebuilt for the new device, and the format list refilled from its capabilities.
        SelectedVideoFilterName = cbxDevice.Text
        BreakGraph()
        updatecap()
        updatemenu()

    End Sub


    Private Sub btnPlay_Click(sender As System.Object, e As System.EventArgs) Handles btnPlay.Click
        PlayVideo()

        If cbxExternalWindow.Checked AndAlso form1 IsNot Nothing Then ' fit external window size with capture  

            Dim resolution As DSVideoGraph.VideoFormat

            If graph1 IsNot Nothing AndAlso graph1.GetVideoResolution(resolution) Then

                ' Each dimension is clamped to the primary screen separately. For example, on a
                ' 1920x1080 screen a 3840x2160 capture gives 1920x1080, and 1280x1440 gives
                ' 1280x1080.
                Dim maxwidth As Long = resolution.Width
                Dim maxheight As Long = resolution.Height

                If Screen.PrimaryScreen.Bounds.Width < maxwidth Then
                    maxwidth = Screen.PrimaryScreen.Bounds.Width
                End If
                If Screen.PrimaryScreen.Bounds.Height < maxheight Then
                    maxheight = Screen.PrimaryScreen.Bounds.Height
                End If

                form1.SetVideoSize(maxwidth, maxheight)
            End If

            ' Brings the external window forward after it has been sized.
            form1.Select()


        ElseIf Not cbxExternalWindow.Checked Then 'not external window
            ResizeVideo()
        End If

    End Sub

    Private Sub btnStop_Click(sender As System.Object, e As System.EventArgs) Handles btnStop.Click
        StopVideoCapture()
    End Sub


    ''' <summary>
    ''' Rebuilds the format list from graph1.VideoCapabilities. The label text is the only link back
    ''' to a capability, so its format must stay identical to the string getselectedformat compares
    ''' against.
    ''' </summary>
    Private Sub updatemenu()

        Dim iselected As Integer = 0
        Try


            cbxCaps.Items.Clear()
            cbxFrameRate.Items.Clear()
            ' Clearing the frame-rate text makes getselectedformat skip the rate check when the
            ' selection below changes. A rate chosen for the previous capability is therefore
            ' never applied to the new one.
            cbxFrameRate.Text = ""

            If graph1 IsNot Nothing AndAlso graph1.VideoCapabilities IsNot Nothing Then

                For Each cap In graph1.VideoCapabilities
                    Dim i As Integer
                    i = cbxCaps.Items.Add(String.Format("{0} {1}x{2} ({3}Hz-{4}Hz)", cap.subTypeName, cap.Width, cap.Height, cap.MinFrameRate, cap.MaxFrameRate))

                    If graph1.SelectedCap IsNot Nothing AndAlso graph1.SelectedCap.Compare(cap) Then 'mark if selected

                        ' If several capabilities compare equal to SelectedCap, the last one wins;
                        ' if none does, index 0 stays selected.
                        iselected = i 'this cap is selected
                    End If


                Next
            End If
        Catch ex As Exception
        End Try

        ' Count acts as a Boolean, nonzero meaning at least one entry. The list was cleared above,
        ' so assigning the index raises SelectedIndexChanged, which runs getselectedformat and
        ' refills the frame-rate list.
        If cbxCaps.Items.Count Then cbxCaps.SelectedIndex = iselected

    End Sub

    ''' <summary>
    ''' Same as updatemenu for input 2, using graph2, cbxCaps2 and cbxFrameRate2.
    ''' </summary>
    Private Sub updatemenu2()

        Dim iselected As Integer = 0
        Try


            cbxCaps2.Items.Clear()
            cbxFrameRate2.Items.Clear()
            cbxFrameRate2.Text = ""

            If graph2 IsNot Nothing AndAlso graph2.VideoCapabilities IsNot Nothing Then

                For Each cap In graph2.VideoCapabilities
                    Dim i As Integer
                    i = cbxCaps2.Items.Add(String.Format("{0} {1}x{2} ({3}Hz-{4}Hz)", cap.subTypeName, cap.Width, cap.Height, cap.MinFrameRate, cap.MaxFrameRate))

                    If graph2.SelectedCap IsNot Nothing AndAlso graph2.SelectedCap.Compare(cap) Then 'mark if selected

                        iselected = i 'this cap is selected

                    End If


                Next
            End If
        Catch ex As Exception
        End Try

        If cbxCaps2.Items.Count Then cbxCaps2.SelectedIndex = iselected

    End Sub

    Private Sub cbxCaps_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxCaps.SelectedIndexChanged 'update available framerates
        UpdateFrameRateSelection(getselectedformat())
    End Sub

    ''' <summary>
    ''' Rebuilds each capability's label and picks the first whose text equals cbxCaps.Text. That
    ''' capability becomes graph1.SelectedCap, and an entered frame rate that isNumber accepts
    ''' within its limits is stored as AvgFrameRate. Nothing is returned, and SelectedCap left
    ''' unchanged, when there is no graph, no capability list or no match.
    ''' </summary>
    Private Function getselectedformat() As DSVideoGraph.VideoCapabilitiesDef

        If graph1 IsNot Nothing AndAlso graph1.VideoCapabilities IsNot Nothing Then
            Dim capsText = cbxCaps.Text
            For Each cap As DSVideoGraph.VideoCapabilitiesDef In graph1.VideoCapabilities

                If capsText = String.Format("{0} {1}x{2} ({3}Hz-{4}Hz)", cap.subTypeName, cap.Width, cap.Height, cap.MinFrameRate, cap.MaxFrameRate) Then
                    graph1.SelectedCap = cap
                    If cbxFrameRate.Text <> "" Then
                        'frame rate specified
                        If isNumber(cbxFrameRate.Text, cap.MinFrameRate, cap.MaxFrameRate) Then
                            'frame rate is in the range cap
                            graph1.SelectedCap.AvgFrameRate = cbxFrameRate.Text
                        End If
                    End If
                    Return cap
                End If

            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Input-2 counterpart of getselectedformat, called from updatecap2 to sync graph2.SelectedCap
    ''' with cbxCaps2 and cbxFrameRate2.
    ''' </summary>
    Private Function getselectedformat2() As DSVideoGraph.VideoCapabilitiesDef

        If graph2 IsNot Nothing AndAlso graph2.VideoCapabilities IsNot Nothing Then
            Dim capsText = cbxCaps2.Text
            For Each cap As DSVideoGraph.VideoCapabilitiesDef In graph2.VideoCapabilities

                If capsText = String.Format("{0} {1}x{2} ({3}Hz-{4}Hz)", cap.subTypeName, cap.Width, cap.Height, cap.MinFrameRate, cap.MaxFrameRate) Then
                    graph2.SelectedCap = cap
                    If cbxFrameRate2.Text <> "" Then
                        'frame rate specified
                        If isNumber(cbxFrameRate2.Text, cap.MinFrameRate, cap.MaxFrameRate) Then
                            'frame rate is in the range cap
                            graph2.SelectedCap.AvgFrameRate = cbxFrameRate2.Text
                        End If
                    End If
                    Return cap
                End If

            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Lists selectable frame rates for Cap. A range where min equals max gives a single entry.
    ''' Otherwise the list holds whole steps from the minimum up to the maximum, with the maximum
    ''' appended if the steps miss it. Finally Cap.AvgFrameRate is preselected.
    ''' </summary>
    Private Sub UpdateFrameRateSelection(Cap As DSVideoGraph.VideoCapabilitiesDef)
        Try
            cbxFrameRate.Items.Clear()
            If Cap.MinFrameRate = Cap.MaxFrameRate Then
                cbxFrameRate.Items.Add(Cap.MinFrameRate)
            Else
                'add all frame rates
                Dim f = Cap.MinFrameRate
                Do
                    cbxFrameRate.Items.Add(f)

                    'fixing floating pointing conversion overflow
                    f += 1
                    ' Rounding after each step turns a fractional minimum into whole numbers from
                    ' then on. Math.Round rounds halves to even, so a minimum of 7.5 lists 7.5,
                    ' then 8, 9 and onward.
                    f = Math.Round(f)

                Loop While f <= Cap.MaxFrameRate

                ' For example, a range of 5 to 29.97 lists 5 through 29, stops because 30 exceeds
                ' 29.97, then appends 29.97. A range ending on a whole number already has it as
                ' the last item, so nothing is added.
                If cbxFrameRate.Items(cbxFrameRate.Items.Count - 1) <> Cap.MaxFrameRate Then
                    cbxFrameRate.Items.Add(Cap.MaxFrameRate)
                End If

            End If
            ' Any exception in this method is swallowed, leaving the list as far as it was filled.
            cbxFrameRate.Text = Cap.AvgFrameRate
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same as UpdateFrameRateSelection, filling cbxFrameRate2 instead.
    ''' </summary>
    Private Sub UpdateFrameRateSelection2(Cap As DSVideoGraph.VideoCapabilitiesDef)
        Try
            cbxFrameRate2.Items.Clear()
            If Cap.MinFrameRate = Cap.MaxFrameRate Then
                cbxFrameRate2.Items.Add(Cap.MinFrameRate)
            Else
                'add all frame rates
                Dim f = Cap.MinFrameRate
                Do
                    cbxFrameRate2.Items.Add(f)

                    'fixing floating pointing conversion overflow
                    f += 1
                    f = Math.Round(f)

                Loop While f <= Cap.MaxFrameRate

                If cbxFrameRate2.Items(cbxFrameRate2.Items.Count - 1) <> Cap.MaxFrameRate Then
                    cbxFrameRate2.Items.Add(Cap.MaxFrameRate)
                End If

            End If
            cbxFrameRate2.Text = Cap.AvgFrameRate
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shared, so it needs no form instance. It returns True at the first device whose PNP ID
    ''' contains any of the listed IDs, and substring matching lets IDs with extra text after them
    ''' match too. A Nothing list, no match or an exception gives False; the last because a Function
    ''' ending without Return yields its type's default.
    ''' </summary>
    Public Shared Function IsGenie1080PPresent() As Boolean
        Try
            Dim devices As List(Of Device) = Device.GetNonWorkingDevices()
            If devices IsNot Nothing Then
                For Each dev As Device In devices
                    If dev.PNPDeviceID.Contains(SYRILIA_OLD_PNPID) Then
                        Return True
                    End If

                    If dev.PNPDeviceID.Contains(SYRILIA_DEXTERA_PNPID) Then
                        Return True
                    End If

                    If dev.PNPDeviceID.Contains(SYRILIA_DALMEVEL_PNPID) Then
                        Return True
                    End If

                    If dev.PNPDeviceID.Contains(SYRILIA_DEXTERA_2_PNPID) Then
                        Return True
                    End If

                    If dev.PNPDeviceID.Contains(SYRILIA_DEXTERA_4K) Then
                        Return True
                    End If
                Next
            End If
            Return False
        Catch ex As Exception
            ' Do nothing
        End Try
    End Function

    ''' <summary>
    ''' Sends the video DMA command with value 1 (start) through the firmware register call. Only a
    ''' reply other than HID_ACK is reported, as a write error.
    ''' </summary>
    Private Sub btnStartVideoDMA_Click(sender As Object, e As EventArgs)
        Try
            Dim index As Byte
            Dim value As Byte

            index = HIDCommand.FX3Command.FX3_CMD_SET_DMA_VIDEO
            value = 1 ' Start

            ' Set fw register
            Dim ret As HIDCommand.ErrorCode = SetFX3Register(index, value)

            ' Check execution response
            If ret = HIDCommand.ErrorCode.HID_ACK Then
            Else
                MessageBoxHIDErrorCode(ret, FrmMain.RequestType.Write)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same command as the start handler, with value 0 to stop video DMA.
    ''' </summary>
    Private Sub btnStopVideoDMA_Click(sender As Object, e As EventArgs)
        Try
            Dim index As Byte
            Dim value As Byte

            index = HIDCommand.FX3Command.FX3_CMD_SET_DMA_VIDEO
            value = 0 ' Stop

            ' Set fw register
            Dim ret As HIDCommand.ErrorCode = SetFX3Register(index, value)

            ' Check execution response
            If ret = HIDCommand.ErrorCode.HID_ACK Then
            Else
                MessageBoxHIDErrorCode(ret, FrmMain.RequestType.Write)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the video handlers, using the audio DMA command with value 1.
    ''' </summary>
    Private Sub btnStartAudioDMA_Click(sender As Object, e As EventArgs)
        Try
            Dim index As Byte
            Dim value As Byte

            index = HIDCommand.FX3Command.FX3_CMD_SET_DMA_AUDIO
            value = 1 ' Start

            ' Set fw register
            Dim ret As HIDCommand.ErrorCode = SetFX3Register(index, value)

            ' Check execution response
            If ret = HIDCommand.ErrorCode.HID_ACK Then
            Else
                MessageBoxHIDErrorCode(ret, FrmMain.RequestType.Write)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Audio DMA stop: the audio command with value 0, with the same error reporting.
    ''' </summary>
    Private Sub btnStopAudioDMA_Click(sender As Object, e As EventArgs)
        Try
            Dim index As Byte
            Dim value As Byte

            index = HIDCommand.FX3Command.FX3_CMD_SET_DMA_AUDIO
            value = 0 ' Stop

            ' Set fw register
            Dim ret As HIDCommand.ErrorCode = SetFX3Register(index, value)

            ' Check execution response
            If ret = HIDCommand.ErrorCode.HID_ACK Then
            Else
                MessageBoxHIDErrorCode(ret, FrmMain.RequestType.Write)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes 1 to the PushPC register, waits 4500 ms when turnoff is True or 1000 ms otherwise,
    ''' then writes 0. The register therefore stays set longer for a turn-off than for a plain
    ''' press.
    ''' </summary>
    Private Sub PushPCButton(turnoff As Boolean)
        Dim ret As HIDCommand.ErrorCode = SetFPGARegister(0, PB_Map.PBRegister.PushPC, 1)
        If turnoff = True Then
            BaseUtility.Time.Wait(4500)
        Else

            BaseUtility.Time.Wait(1000)
        End If
        ret = SetFPGARegister(0, PB_Map.PBRegister.PushPC, 0)
    End Sub

End Class
