Imports System.Windows.Forms

' The Cypress device tree, an image run from the FX3 RAM, an image written to the SPI flash through the
' boot programmer, the entire flash of a product; the checks and error paths of these downloads.
Public Class BootJobTests

    Private Shared Image As String

    ''' <summary>The module's own FX3 firmware, dumped once from the flash with the FX3 region's Dump button.</summary>
    Private Shared Function Firmware() As String
        If Image Is Nothing Then
            Dim path = App.TempFile("module-fx3.img")
            App.Files.Enqueue(path)
            App.Click(App.Form.btnSPIFlashDump)
            Assert.Equal({"FX3 firmware read from EEPROM!"}, App.Messages)
            Image = path
        End If
        Return Image
    End Function

    Private Shared Function Tree() As List(Of String)
        Return App.Ui(Function() App.Form.TreeView1.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToList())
    End Function

    Private Shared Function Progress() As String
        Return App.Ui(Function() App.Form.lblBootProgress.Text)
    End Function

    ''' <summary>The user brings the tree's tab forward and clicks the first device.</summary>
    Friend Shared Sub SelectDevice()
        App.Ui(Sub()
                   Dim p = App.Form.TreeView1.Parent
                   While p IsNot Nothing
                       If TypeOf p Is TabPage Then CType(p.Parent, TabControl).SelectedTab = CType(p, TabPage)
                       p = p.Parent
                   End While
                   App.Form.TreeView1.SelectedNode = App.Form.TreeView1.Nodes(0)
               End Sub)
    End Sub

    ''' <summary>A menu item of the tree's context menu, clicked as a user does.</summary>
    Private Shared Sub ClickMenu(item As ToolStripMenuItem)
        App.Ui(Sub()
                   App.Messages.Clear()
                   item.PerformClick()
               End Sub)
    End Sub

    ''' <summary>Share tab: 00 00 written at flash 0 and a reset; the FX3 comes up in its ROM bootloader.</summary>
    Private Shared Sub ToBootloader()
        App.Click(App.Form.btnPutInBootloader)
        InBootloader()
    End Sub

    ''' <summary>
    ''' The bootloader is in the tree as soon as it attaches; then the user waits until the form's timer shows the
    ''' module gone (Connect disabled), which lists the tree anew.
    ''' </summary>
    Friend Shared Sub InBootloader()
        Assert.Equal({"Cypress FX3 USB BootLoader Device"}, Tree())
        Dim until = DateTime.Now.AddSeconds(10)
        While App.Ui(Function() App.Form.btnConnect.Enabled) AndAlso DateTime.Now < until
            Threading.Thread.Sleep(100)
        End While
    End Sub

    ''' <summary>The dumped firmware written to the flash through the boot programmer; the module boots it.</summary>
    Private Shared Sub ProgramFirmwareBack()
        SelectDevice()
        App.Files.Enqueue(Firmware())
        App.Click(App.Form.btnProgramSPIImage)
        Assert.Equal("Programming of SPI FLASH Succeeded", Progress())
        Assert.Empty(Tree())
        Reconnect()
    End Sub

    ''' <summary>
    ''' The user waits for the Connect and Disconnect buttons, which come back once the firmware runs, closes the
    ''' connection to the module that went away and connects anew.
    ''' </summary>
    Private Shared Sub Reconnect()
        Dim until = DateTime.Now.AddSeconds(10)
        While Not App.Ui(Function() App.Form.btnDisconnect.Enabled) AndAlso DateTime.Now < until
            Threading.Thread.Sleep(100)
        End While
        App.Click(App.Form.btnDisconnect)
        App.Connected()
    End Sub

    <Fact>
    Public Sub DeviceTreeListsTheBootloaderAndDescribesIt()
        Dim f = App.Connected()
        Firmware()
        Assert.Empty(Tree())
        Assert.False(App.Ui(Function() f.btnProgramRAMImage.Enabled))
        ToBootloader()
        Assert.True(App.Ui(Function() f.btnProgramRAMImage.Enabled AndAlso f.btnProgramSPIImage.Enabled))
        SelectDevice()
        Dim desc = App.Ui(Function() f.DescText.Text)
        Assert.Contains("FriendlyName=""Cypress FX3 USB BootLoader Device""", desc)
        Assert.Contains("VendorID=""04B4""", desc)
        Assert.Contains("ProductID=""00F3""", desc)
        ' Once the firmware runs again the device is removed from the tree.
        ProgramFirmwareBack()
        Assert.Equal("", App.Ui(Function() f.DescText.Text))
        Assert.False(App.Ui(Function() f.btnProgramRAMImage.Enabled))
    End Sub

    <Fact>
    Public Sub RamImageRunsWithoutTouchingTheFlash()
        Dim f = App.Connected()
        Dim fw = Firmware()
        ToBootloader()
        SelectDevice()
        App.Files.Enqueue(fw)
        ClickMenu(f.ToolStripMenuItem1)
        Assert.Equal("Programming Succeeded", Progress())
        Assert.Empty(Tree())
        Reconnect()
        ' The flash still begins with 00 00: a reset brings the bootloader back.
        App.Click(f.btnResetFX3)
        InBootloader()
        ProgramFirmwareBack()
    End Sub

    <Fact>
    Public Sub SpiImageIsWrittenThroughTheBootProgrammer()
        Dim f = App.Connected()
        Dim fw = Firmware()
        ToBootloader()
        SelectDevice()
        App.Files.Enqueue(fw)
        ClickMenu(f.ToolStripMenuItem2)
        Assert.Equal("Programming of SPI FLASH Succeeded", Progress())
        Assert.Empty(Tree())
        Reconnect()
        App.Files.Enqueue(fw)
        App.Click(f.btnSPIFlashVerify)
        Assert.Equal({"FX3 firmware Verified!"}, App.Messages)
    End Sub

    <Fact>
    Public Sub EntireFlashOfTheCheckedProduct()
        Dim f = App.Connected()
        Dim fw = Firmware()
        App.Files.Enqueue(fw)
        App.Click(f.btnShare2BinBrowse)
        Assert.Equal(fw, App.Ui(Function() f.txtShare2Bin.Text))
        App.Click(f.cbxSHARE2)
        Try
            App.Click(f.btnBootProgram)
        Finally
            App.Click(f.cbxSHARE2)
        End Try
        Assert.Equal("Programming of SPI FLASH Succeeded", Progress())
        Assert.True(App.Ui(Function() f.Enabled AndAlso Not f.txtProgramming.Visible))
        Assert.Empty(Tree())
        Reconnect()
    End Sub

    <Fact>
    Public Sub DownloadsStopOnMissingChoicesAndBadImages()
        Dim f = App.Connected()
        Dim fw = Firmware()
        ' No product checked: the module is left in its bootloader with a message.
        Assert.False(App.Ui(Function() f.cbxSHARE2.Checked))
        App.Click(f.btnBootProgram)
        Assert.Equal({"You must select which type of device you need to update by checking the right checkbox"}, App.Messages)
        InBootloader()
        ' An image with a changed data word fails its checksum and is not run.
        Dim bad = IO.File.ReadAllBytes(fw)
        bad(20) = bad(20) Xor CByte(1)
        App.Files.Enqueue(App.TempFile("bad-fx3.img", bad))
        SelectDevice()
        App.Click(f.btnProgramRAMImage)
        Assert.Equal("Programming Failed", Progress())
        Assert.Equal({"Cypress FX3 USB BootLoader Device"}, Tree())
        ' The tree was listed anew after the download: no device is selected.
        App.Click(f.btnProgramRAMImage)
        Assert.Equal({"Select an Cypress USB device in the device tree."}, App.Messages)
        ' Without CyBootProgrammer.img beside the executable nothing is loaded.
        Dim placed = IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), "CyBootProgrammer.img")
        If IO.File.Exists(placed) Then IO.File.Move(placed, placed & ".away")
        Try
            SelectDevice()
            App.Click(f.btnProgramSPIImage)
        Finally
            If IO.File.Exists(placed & ".away") Then IO.File.Move(placed & ".away", placed)
        End Try
        Assert.Equal({"Can't find the file"}, App.Messages)
        Assert.Equal({"Cypress FX3 USB BootLoader Device"}, Tree())
        ProgramFirmwareBack()
    End Sub
End Class

' The video and audio device lists, the capabilities of the chosen device and the frame rates of the
' chosen capability (UpdateFrameRateSelection), for both inputs; the audio graph and the separate video window.
Public Class VideoJobTests

    Private Shared Function Items(box As ComboBox) As List(Of String)
        Return App.Ui(Function() box.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToList())
    End Function

    Private Shared Function Rates(box As ComboBox) As List(Of Double)
        Return App.Ui(Function() box.Items.Cast(Of Object).Select(Function(i) CDbl(i)).ToList())
    End Function

    <Fact>
    Public Sub RefreshListsTheCaptureDevicesAndRenderers()
        Dim f = App.Start()
        App.Click(f.btnRefresh)
        Assert.Empty(App.Messages)
        Assert.Equal({"SYRILIA SHARE2"}, Items(f.cbxDevice))
        Assert.Equal({"SYRILIA SHARE2"}, Items(f.cbxDevice2))
        Assert.Equal({"SYRILIA SHARE2 Audio"}, Items(f.cbxAudioDevice))
        Assert.Equal({"Default WaveOut Device"}, Items(f.cbxAudioRender))
        Assert.Equal("SYRILIA SHARE2", App.Ui(Function() f.cbxDevice.Text))
        Assert.Equal("Default WaveOut Device", App.Ui(Function() f.cbxAudioRender.Text))
    End Sub

    <Fact>
    Public Sub ChosenDeviceListsItsCapsAndTheirFrameRates()
        Dim f = App.Start()
        ' Refresh chooses the first device of each list anew.
        App.Click(f.btnRefresh)
        Assert.Empty(App.Messages)
        Dim caps = {"YUY2 1920x1080 (5Hz-60Hz)", "YUY2 1280x720 (5Hz-60Hz)", "MJPG 1920x1080 (7.5Hz-60Hz)", "MJPG 1280x720 (7.5Hz-60Hz)"}
        Dim whole = Enumerable.Range(5, 56).Select(Function(i) CDbl(i)).ToList()
        Dim fromHalf = {7.5}.Concat(Enumerable.Range(8, 53).Select(Function(i) CDbl(i))).ToList()
        For Each box In {New With {.Caps = f.cbxCaps, .Rates = f.cbxFrameRate}, New With {.Caps = f.cbxCaps2, .Rates = f.cbxFrameRate2}}
            ' The device's current format, at its current rate.
            Assert.Equal(caps, Items(box.Caps))
            Assert.Equal(caps(0), App.Ui(Function() box.Caps.Text))
            Assert.Equal(whole, Rates(box.Rates))
            Assert.Equal("60", App.Ui(Function() box.Rates.Text))
            ' A 7.5-60 Hz capability: 7.5, then the whole rates up to 60, each once.
            App.Ui(Sub() box.Caps.SelectedIndex = 2)
            Assert.Equal(fromHalf, Rates(box.Rates))
            Assert.Equal("60", App.Ui(Function() box.Rates.Text))
            App.Ui(Sub() box.Caps.SelectedIndex = 0)
        Next
    End Sub

    ''' <summary>The audio graph on the stand-in's audio input, bound here: Mono refuses FindAudioInput's COM releases.</summary>
    Private Class AudioGraph
        Inherits USB3Debugger.DSAudioGraph
        Public Source As DirectShowLib.IBaseFilter

        Public Sub New()
            MyBase.New("SYRILIA Audio", IntPtr.Zero)
        End Sub

        Public Overrides Function FindAudioInput(FilterName As String) As DirectShowLib.IBaseFilter
            Dim o As Object = Nothing
            DirectShowLib.DsDevice.GetDevicesOfCat(DirectShowLib.FilterCategory.AudioInputDevice)(0).Mon.BindToObject(Nothing, Nothing, GetType(DirectShowLib.IBaseFilter).GUID, o)
            Source = CType(o, DirectShowLib.IBaseFilter)
            Return Source
        End Function
    End Class

    ''' <summary>A video window that counts the messages passed on to it, and a media control whose Run fails.</summary>
    Private Class Fake
        Implements DirectShowLib.IVideoWindow, DirectShowLib.IMediaControl
        Public Messages As Integer

        Public Function NotifyOwnerMessage(hwnd As IntPtr, msg As Integer, wParam As IntPtr, lParam As IntPtr) As Integer Implements DirectShowLib.IVideoWindow.NotifyOwnerMessage
            Messages += 1
            Return 0
        End Function
        Public Function Run() As Integer Implements DirectShowLib.IMediaControl.Run
            Return USB3Debugger.HRESULT.E_FAIL
        End Function
        Public Function Done() As Integer Implements DirectShowLib.IMediaControl.Stop, DirectShowLib.IMediaControl.StopWhenReady
            Return 0
        End Function
        Public Function Style(s As DirectShowLib.WindowStyle) As Integer Implements DirectShowLib.IVideoWindow.put_WindowStyle
            Return 0
        End Function
        Public Function Visible(v As DirectShowLib.OABool) As Integer Implements DirectShowLib.IVideoWindow.put_Visible
            Return 0
        End Function
        Public Function Owner(o As IntPtr) As Integer Implements DirectShowLib.IVideoWindow.put_Owner
            Return 0
        End Function
        Public Function Position(x As Integer, y As Integer, w As Integer, h As Integer) As Integer Implements DirectShowLib.IVideoWindow.SetWindowPosition
            Return 0
        End Function
    End Class

    Private Shared Sub SetField(Of T)(o As T, name As String, value As Object)
        GetType(T).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(o, value)
    End Sub

    <Fact>
    Public Sub AudioGraphBuildsRecordsDisconnectsAndShowsAFailedRun()
        App.Start()
        Dim g As New AudioGraph With {.SelectedAudioDev = "SYRILIA SHARE2 Audio"}
        App.Ui(Sub() App.Messages.Clear())
        Assert.True(App.Ui(Function() g.BuildTheGraph()))
        Assert.True(g.isGraphBuilded)
        App.Ui(Sub() g.Record(True))
        Assert.Empty(App.Messages)
        Assert.True(g.isGraphRunning)
        App.Ui(Sub() g.Record(False))
        ' The capture pin is free again (Mono then refuses the release of the stand-in's managed pin).
        App.Ui(Sub()
                   Try
                       g.DisconnectTheGraph()
                   Catch ex As ArgumentException
                   End Try
               End Sub)
        Dim pin As DirectShowLib.IPin = Nothing
        Assert.Equal(0, New DirectShowLib.CaptureGraphBuilder2().FindPin(g.Source, DirectShowLib.PinDirection.Output, Nothing, Nothing, True, 0, pin))
        ' Run failing on every try is shown and the graph is not taken as running.
        SetField(Of USB3Debugger.DSAudioGraph)(g, "MediaControl", New Fake)
        App.Ui(Sub() g.Play(True))
        Assert.Contains("Unspecified error", Assert.Single(App.Messages))
        Assert.False(g.isGraphRunning)
    End Sub

    <Fact>
    Public Sub VideoWindowPassesMessagesToItsGraphAndHidesOnClose()
        App.Start()
        Dim window As New Fake
        Dim g As New USB3Debugger.GENIE1080P.DSVideoGraph("SYRILIA", IntPtr.Zero)
        SetField(g, "VideoWindow", window)
        Dim form = App.Ui(Function() New USB3Debugger.frmVideo With {.DSGraph = g})
        App.Ui(Sub() form.Show())
        Assert.True(App.Ui(Function() window.Messages) > 0)
        ' The user's close hides the window, kept for the next video; Windows shutdown closes it.
        App.Ui(Sub() form.Close())
        Assert.False(App.Ui(Function() form.Visible))
        Assert.False(App.Ui(Function() form.IsDisposed))
        Dim shutdown As New FormClosingEventArgs(CloseReason.WindowsShutDown, False)
        App.Ui(Sub() GetType(Form).GetMethod("OnFormClosing", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {shutdown}))
        Assert.False(shutdown.Cancel)
        App.Ui(Sub() form.Dispose())
    End Sub
End Class
