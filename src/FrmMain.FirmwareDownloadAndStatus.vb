' Reads FX3 firmware images into a Cypress FX3 device's RAM or SPI flash through the CyUSB
' library, and polls the HID-connected device on a timer to refresh the status labels. Firmware
' downloads take their device from the tree selection or from the first enumerated device with a
' fixed product ID. They also require the FX3 bootloader to be running, and they remember the
' chosen image path in user settings. Timer2_Tick turns logging off and reads version, video
' format, frame and line rate, PIP, UART, network and EDID registers through GetFX3Register and
' the GetVideoInput helpers. It then restores the logging flags in its Finally block.
Imports CyUSB
Imports USB3Debugger.HIDCommand

Partial Friend Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Downloads an image picked by the user into FX3 RAM, using the device selected in TreeView1;
    ''' nothing is downloaded if no FX3 is selected or its bootloader is not running.
    ''' </summary>
    Private Sub DowloadFx3FirmwareToRAM()
        ' Set the CypressUsb3SuiteDevice object for this USB device.
        myDevice = FxDevDeviceSelected()

        If myDevice Is Nothing Then Exit Sub
        ' TryCast yields Nothing for a selected device that is not an FX3, so such devices end the
        ' method without any message.
        Dim Fx3 As CyFX3Device = TryCast(myDevice, CyFX3Device)

        If Fx3 Is Nothing Then Exit Sub
        ' A RAM download needs the bootloader, so a device already running firmware only gets a
        ' prompt to reset it.
        If Not Fx3.IsBootLoaderRunning Then
            MessageBox.Show("Please reset your device to download firmware", "Bootloader is not running")
        Else

            Dim opf = New OpenFileDialog
            opf.Filter = "Firmware Image files (*.img) | *.img"
            ' Prefills the dialog with the last image path kept in user settings.
            opf.FileName = My.Settings.FX3FirmwareRAM

            If Fx3 IsNot Nothing Then
                If (opf.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                    ' The path is saved before the download starts, so it is remembered even when
                    ' DownloadFw reports a failure.
                    My.Settings.FX3FirmwareRAM = opf.FileName
                    My.Settings.Save()
                    Dim dRet As FX3_FWDWNLOAD_ERROR_CODE = FX3_FWDWNLOAD_ERROR_CODE.SUCCESS

                    lblBootProgress.Text = "Programming RAM of " + Fx3.FriendlyName
                    ' DoEvents lets the label repaint before DownloadFw blocks the UI thread for
                    ' the length of the transfer.
                    My.Application.DoEvents()
                    dRet = Fx3.DownloadFw(opf.FileName, FX3_FWDWNLOAD_MEDIA_TYPE.RAM)
                    ' GetFwErrorString turns the returned code into text, so the label reads
                    ' "Programming " followed by the library's result message.
                    lblBootProgress.Text = "Programming " + Fx3.GetFwErrorString(dRet)
                    My.Application.DoEvents()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This overload takes the first device with ProductID &amp;H4720. If none matches, nothing is
    ''' downloaded.
    ''' </summary>
    Private Sub DowloadFx3FirmwareToRAM(ByVal Firmware As String)
        ' Set the CypressUsb3SuiteDevice object for this USB device.
        For Usb3Index As Integer = 0 To usbDevices.Count - 1
            ' If no device matches, the loop still leaves myDevice set to the last device checked,
            ' or to its earlier value when usbDevices is empty.
            myDevice = usbDevices.Item(Usb3Index)
            If (myDevice IsNot Nothing) AndAlso myDevice.ProductID = &H4720 Then Exit For
        Next

        ' The product ID is checked again here because the loop above can finish without a match
        ' and leave a non-matching device in myDevice.
        If myDevice Is Nothing OrElse myDevice.ProductID <> &H4720 Then Exit Sub
        Dim Fx3 As CyFX3Device = TryCast(myDevice, CyFX3Device)

        If Fx3 Is Nothing Then Exit Sub
        If Not Fx3.IsBootLoaderRunning Then Exit Sub

        If Fx3 IsNot Nothing Then
            ' Stores the given path as the remembered RAM image, the same setting the interactive
            ' overload prefills its dialog from.
            My.Settings.FX3FirmwareRAM = Firmware
            My.Settings.Save()
            Dim dRet As FX3_FWDWNLOAD_ERROR_CODE = FX3_FWDWNLOAD_ERROR_CODE.SUCCESS

            lblBootProgress.Text = "Programming RAM of " + Fx3.FriendlyName
            My.Application.DoEvents()
            dRet = Fx3.DownloadFw(Firmware, FX3_FWDWNLOAD_MEDIA_TYPE.RAM)
            lblBootProgress.Text = "Programming " + Fx3.GetFwErrorString(dRet)
            My.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Programs an image into the FX3's SPI flash; a non-empty file path skips the dialog, and
    ''' otherwise the user picks the image.
    ''' </summary>
    Public Sub DownloadUserImgInSPIEEPROM(ByRef Fx3 As CyFX3Device, Optional ByVal file As String = "")
        Dim dRet As FX3_FWDWNLOAD_ERROR_CODE = FX3_FWDWNLOAD_ERROR_CODE.FAILED
        Dim opf = New OpenFileDialog
        opf.Filter = "Firmware Image files (*.img) | *.img"
        ' With a path supplied, the download runs straight away, without any check on Fx3 or the
        ' bootloader.
        If file <> "" Then
            lblBootProgress.Text = "Programming of SPI FLASH in Progress..."
            My.Application.DoEvents()
            dRet = Fx3.DownloadFw(file, FX3_FWDWNLOAD_MEDIA_TYPE.SPIFLASH)
            lblBootProgress.Text = "Programming of SPI FLASH " + Fx3.GetFwErrorString(dRet)
            My.Application.DoEvents()
        Else
            ' AndAlso stops the dialog from opening when Fx3 is Nothing, so that case also ends in
            ' the "User Cancelled operation" message.
            If Fx3 IsNot Nothing AndAlso opf.ShowDialog() = Windows.Forms.DialogResult.OK Then
                lblBootProgress.Text = "Programming of SPI FLASH in Progress..."
                My.Application.DoEvents()
                dRet = Fx3.DownloadFw(opf.FileName, FX3_FWDWNLOAD_MEDIA_TYPE.SPIFLASH)
                lblBootProgress.Text = "Programming of SPI FLASH " + Fx3.GetFwErrorString(dRet)
                My.Application.DoEvents()
            Else
                lblBootProgress.Text = "User Cancelled operation"
                My.Application.DoEvents()
            End If
        End If
        opf.FileName = ""
    End Sub

    ''' <summary>
    ''' Returns the CyUSBDevice for the device tree's current selection, or Nothing after showing a
    ''' message when nothing usable is selected.
    ''' </summary>
    Public Function FxDevDeviceSelected() As CyUSB.CyUSBDevice
        Dim tn As TreeNode = TreeView1.SelectedNode
        Dim selectedDev As CyUSB.CyUSBDevice = Nothing
        If tn Is Nothing Then
            MessageBox.Show("Select an Cypress USB device in the device tree.", "Wrong device selected")
            Return Nothing
        End If

        ' if the device is a sub-node of the device we'll set the Tn to it's master
        While tn.Parent IsNot Nothing
            ' Child nodes only describe parts of a device, so the walk climbs to the root node,
            ' whose Tag holds the device object.
            tn = tn.Parent
        End While

        'The Tag property of the treenode holds the corresponding CypressUsb3SuiteDevice object.
        selectedDev = CType(tn.Tag, CyUSBDevice)

        ' A root Tag of Nothing gives Nothing here, while a Tag of an unrelated type would make
        ' CType throw instead.
        If selectedDev Is Nothing Then
            MessageBox.Show("Select an Cypress USB device in the device tree.", "Wrong device selected")
        End If

        Return selectedDev
    End Function

    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim selectedNode As TreeNode = TreeView1.SelectedNode

        ' Shows the Tag text of whatever node was clicked, at any depth, unlike
        ' FxDevDeviceSelected, which always climbs to the root.
        DescText.Text = selectedNode.Tag.ToString()

    End Sub

    Private Sub MenuStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs)

    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click

        ' The menu items trigger the matching buttons, so menu and button actions share one
        ' handler path.
        btnProgramRAMImage.PerformClick()
    End Sub

    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        btnProgramSPIImage.PerformClick()
    End Sub

    ''' <summary>
    ''' Periodic status poll that rereads device registers and refreshes the labels and button
    ''' states; logging is switched off for the whole tick and restored in Finally.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        ' The current logging flags are captured first so that the Finally block can put them back
        ' after this tick's register traffic.
        Dim savedEnableLog As Boolean = EnableLog
        Dim savedDebugConsoleWrite As Boolean = EnableDebugConsoleWrite
        Dim lastHidState As Boolean = False
        Dim bFlashModuleAvailable As Byte
        Dim FpgaVersionX As Byte = 0
        Dim FpgaVersionY As Byte = 0
        Dim BoardVersionX As Integer = 0
        Dim BoardVersionY As Integer = 0
        Dim BoardRev As Integer = 0
        Dim macBytes(6) As Byte
        Dim AppVersByte(3) As Byte
        Dim ipBytes(4) As Byte
        Dim fx3VersionMajor As Byte
        Dim fx3VersionMinor As Byte
        Dim labelText As String
        Dim inputText As String
        Dim input2Text As String
        Dim registerValue As Byte
        Dim pipBytes() As Byte
        Dim vErr As ErrorCode
        Dim Vid1, Vid2 As VideoFormat
        Dim valid3 As Boolean
        Dim valid4 As Boolean
        Dim AppValid1 As Boolean
        Try
            If MyHid IsNot Nothing Then
                lastHidState = MyHid.EnableLog
                ' The HID layer's own logging is muted as well, so this stream of register reads
                ' does not fill the log on every tick.
                MyHid.EnableLog = False
            End If

            ' recheck FX3 version
            fx3VersionMajor = 0
            fx3VersionMinor = 0
            labelText = "FX3 Not Detected"
            inputText = "FX3 Not Detected"
            input2Text = "FX3 Not Detected"
            registerValue = 0
            ' Two-byte scratch buffer reused for every LSB/MSB pair of the PIP coordinate reads.
            pipBytes = New Byte(2) {}

            EnableLog = False  ' Disable logging
            EnableDebugConsoleWrite = False
            ' vErr starts as a no-response code, so if no device is present, the busy check below
            ' still lets the label show "FX3 Not Detected".
            vErr = ErrorCode.HID_NO_RESPONSE_OR_INVALID

            If (isDevicePresent()) Then
                ' Insert FX3 FW Version
                vErr = GetFX3Register(FX3Register.VersionMajor, fx3VersionMajor)
                'Insert FX3 VERSION
                If vErr = ErrorCode.HID_ACK Then
                    vErr = GetFX3Register(FX3Register.VersionMinor, fx3VersionMinor)
                    If vErr = ErrorCode.HID_ACK Then
                        ' Major 6 and minor 14 give the label "6.14"; if the minor read fails, the
                        ' label stays "FX3 Not Detected".
                        labelText = $"{fx3VersionMajor}.{fx3VersionMinor}"
                    Else
                        AppValid1 = True
                    End If
                End If

                valid3 = False
                vErr = GetFX3Register(FX3Register.GeneralRegister, registerValue)   'Insert Device status
                If vErr = ErrorCode.HID_ACK Then
                    ' A clear bit 1 (mask &H2) in the general register adds " (Device not
                    ' initialised)", e.g. "6.14 (Device not initialised)".
                    If (registerValue And &H2) = 0 Then
                        If labelText = "" Then
                            labelText = "Device not initialised"
                        Else
                            labelText += " (Device not initialised)"
                        End If
                    End If
                End If
            End If
            ' When the last read reported the device as busy, the label keeps its previous text
            ' instead of showing a placeholder.
            If (vErr <> ErrorCode.HID_BUSY) Then
                'update the lable if no error
                lblFX3Version.Text = labelText
            End If

            ' recheck FPGA version
            vErr = ErrorCode.HID_NO_RESPONSE_OR_INVALID
            labelText = "FPGA Not Detected"
            vErr = GetFX3Register(FX3Register.FPGAVersion, registerValue)
            ' A reply of &HFF is treated like no FPGA, and the label then keeps "FPGA Not
            ' Detected".
            If vErr = ErrorCode.HID_ACK AndAlso registerValue <> &HFF Then
                Dim page As Byte = 3
                Dim address As Byte = 4
                Dim value As Byte = 0
                Dim suffix As String = ""

                ' Bit 0 of FPGA register page 3, address 4 chooses the suffix: set gives " (OK)",
                ' clear gives " (Failed)", and a failed read gives " (Error)".
                vErr = GetFPGARegister(page, address, value)
                If vErr = ErrorCode.HID_ACK Then
                    If value And 1 Then
                        suffix = " (OK)"
                    Else
                        suffix = " (Failed)"
                    End If
                Else
                    suffix = " (Error)"
                End If

                ' The high nibble is the major version and the low nibble the minor; &H35 gives 3
                ' and 5 and the label "3.5". FpgaVersionX drives the rate-reading branches below.
                FpgaVersionX = (registerValue And &HF0) >> 4
                FpgaVersionY = registerValue And &HF
                labelText = $"{(registerValue And &HF0) >> 4}.{registerValue And &HF}" & suffix
            End If

            lblFPGAVersion.Text = labelText

            ' recheck application version
            If isDevicePresent() Then
                ' Only product IDs 19 and 21 have the three application version registers read.
                If MyHid.DeviceAttributes.ProductID = 19 Or MyHid.DeviceAttributes.ProductID = 21 Then
                    GetFX3Register(FX3Register.REG_STREAMERAPP_MAJOR, AppVersByte(0))
                    GetFX3Register(FX3Register.REG_STREAMERAPP_MINOR, AppVersByte(1))
                    GetFX3Register(FX3Register.REG_STREAMERAPP_BUILD, AppVersByte(2))
                    ' If all three bytes are zero, the label keeps its earlier text rather than
                    ' showing "0.0.0".
                    If AppVersByte(0) <> 0 Or AppVersByte(1) <> 0 Or AppVersByte(2) <> 0 Then
                        lblAppVersion.Text = $"{AppVersByte(0)}.{AppVersByte(1)}.{AppVersByte(2)}"
                    End If
                End If
            End If

            ' recheck video input format
            inputText = "Device Not Detected"
            If isDevicePresent() Then
                ' The product ID picks the video source: IDs below 9 read the HDMI receiver over
                ' I2C, the listed IDs read both FPGA inputs, and every other ID reads only the
                ' first FPGA input.
                If MyHid.DeviceAttributes.ProductID < 9 Then
                    vErr = GetVideoInputI2C(Vid1)
                ElseIf MyHid.DeviceAttributes.ProductID = 12 Or MyHid.DeviceAttributes.ProductID = 13 _
                    Or MyHid.DeviceAttributes.ProductID = 14 Or MyHid.DeviceAttributes.ProductID = 15 _
                    Or MyHid.DeviceAttributes.ProductID = 20 Or MyHid.DeviceAttributes.ProductID = 19 Then
                    vErr = GetVideoInputFPGA(Vid1)
                    vErr = GetVideoInput2FPGA(Vid2)
                Else
                    vErr = GetVideoInputFPGA(Vid1)
                End If

                If MyHid.DeviceAttributes.ProductID = 16 Or MyHid.DeviceAttributes.ProductID = 4 Then
                    ' Versions below 6.14 disable the convert buttons, so 5.20 and 6.13 disable
                    ' while 6.14 and 7.0 enable. If the FX3 version read failed, both parts stay 0
                    ' and the buttons are disabled.
                    If fx3VersionMajor < 6 Or (fx3VersionMajor = 6 And fx3VersionMinor < 14) Then
                        btnCvrt4k.Enabled = False
                        btnCvrtHD.Enabled = False
                    Else
                        btnCvrt4k.Enabled = True
                        btnCvrtHD.Enabled = True
                    End If
                Else
                    btnCvrt4k.Enabled = False
                    btnCvrtHD.Enabled = False
                End If

                If MyHid.DeviceAttributes.ProductID = 19 Or MyHid.DeviceAttributes.ProductID = 21 Then
                    ' Register 24 bit &H20 enables the flash module button and is reused just
                    ' below for the application button.
                    GetFX3Register(24, bFlashModuleAvailable)
                    If bFlashModuleAvailable And &H20 Then
                        btnFlashModule.Enabled = True
                    Else
                        btnFlashModule.Enabled = False
                    End If

                    ' Programming the application is allowed when either the flash module bit is
                    ' set or a non-zero application version was read above.
                    If (bFlashModuleAvailable And &H20) Or (AppVersByte(0) <> 0 Or AppVersByte(1) <> 0 Or AppVersByte(2) <> 0) Then
                        btnProgramApp.Enabled = True
                    Else
                        btnProgramApp.Enabled = False
                    End If
                End If


                valid3 = True
                ' The active size is shown as width x height, e.g. "1920x1080"; the frame and line
                ' rate sections below may append a rate or rewrite this text.
                If Vid1.Locked Then
                    inputText = $"{Vid1.ActivesPixel}x{Vid1.ActiveLinesF0}"
                Else
                    inputText = "No Input"
                End If
                If Vid2.Locked Then
                    input2Text = $"{Vid2.ActivesPixel}x{Vid2.ActiveLinesF0}"
                Else
                    input2Text = "No Input"
                End If
            Else
                ' With no device present, the device-specific buttons are disabled and the input
                ' labels get "Device Not Detected" or their initial text.
                btnFlashModule.Enabled = False
                btnCvrt4k.Enabled = False
                btnCvrtHD.Enabled = False
            End If

            ' vErr now holds the result of the last video input read, or of the FPGA reads if no
            ' device was present; a busy reply skips the rate sections.
            If vErr <> ErrorCode.HID_BUSY Then

                Dim framerate As Double = 0
                Dim framerate2 As Double = 0

                'Insert Frame Rate
                If FpgaVersionX >= 3 Or MyHid.DeviceAttributes.ProductID = 12 _
                    Or MyHid.DeviceAttributes.ProductID = 13 Or MyHid.DeviceAttributes.ProductID = 14 _
                    Or MyHid.DeviceAttributes.ProductID = 15 Or MyHid.DeviceAttributes.ProductID = 20 _
                    Or MyHid.DeviceAttributes.ProductID = 19 Or MyHid.DeviceAttributes.ProductID = 22 _
                    Or MyHid.DeviceAttributes.ProductID = 21 Then
                    ' FPGA major 3 or later, or one of the listed product IDs, reads frame rates
                    ' from FX3 registers, for both inputs; older devices take the SPI path, for
                    ' the first input only.
                    If Vid1.Locked Then
                        If GetFrameRateFX3Register(framerate) Then
                            If framerate > 0 Then
                                inputText = inputText & $"@{framerate:0.00}"
                            End If
                        End If
                    End If
                    If Vid2.Locked Then
                        If GetFrameRateFX3Register2(framerate2) Then
                            If framerate2 > 0 Then
                                input2Text = input2Text & $"@{framerate2:0.00}"
                            End If
                        End If
                    End If
                Else
                    ' Older devices compute the frame rate from the SPI read, passing in the Vid1
                    ' format just read.
                    If Vid1.Locked Then
                        If GetFrameRateSPI(Vid1, framerate) Then
                            If framerate > 0 Then
                                inputText = inputText & $"@{framerate:0.00}"
                            End If
                        End If
                    End If
                End If

                'Insert Line Rate
                Dim LineRate As Double = -1

                labelText = "Device Not Detected"
                ' FPGA majors 3 and 4 take the precise line rate path even when the product ID is
                ' also in the list of the next branch.
                If FpgaVersionX >= 3 AndAlso FpgaVersionX < 5 Then
                    If Vid1.Locked Then
                        If GetLineRatePrecise(LineRate) Then
                            If LineRate > 0 Then

                                ' The line rate count is scaled by 256 / (count × 10^-8); a count
                                ' of 1,000,000 gives 256 / 0.01 = 25600.
                                Dim freq As Double = 256 / (LineRate * 10.0 ^ -8)

                                labelText = $"{freq:0.00}"

                                'do additional processing to determine the TotalLines and frame rate
                                If Vid1.ActivesPixel = 1920 AndAlso freq < 27000 Then

                                    Vid1.TotalLine = 1125
                                    Vid1.ActiveLinesF0 = 1080
                                    framerate = 23.98
                                    inputText = $"{Vid1.ActivesPixel}x{Vid1.ActiveLinesF0}@{framerate:0.00}"

                                ElseIf Vid1.ActivesPixel = 1280 AndAlso freq < 18000 Then

                                    ' For a width of 1280 with a rate below 18000 (a count of
                                    ' 1,600,000 gives 16000), the format is taken as 720 active of
                                    ' 750 total lines at 23.98.
                                    Vid1.TotalLine = 750
                                    Vid1.ActiveLinesF0 = 720
                                    framerate = 23.98
                                    inputText = $"{Vid1.ActivesPixel}x{Vid1.ActiveLinesF0}@{framerate:0.00}"
                                End If

                            End If
                        End If
                    End If
                ElseIf FpgaVersionX >= 5 Or MyHid.DeviceAttributes.ProductID = 12 _
                    Or MyHid.DeviceAttributes.ProductID = 13 Or MyHid.DeviceAttributes.ProductID = 14 _
                    Or MyHid.DeviceAttributes.ProductID = 15 Or MyHid.DeviceAttributes.ProductID = 20 _
                    Or MyHid.DeviceAttributes.ProductID = 19 Or MyHid.DeviceAttributes.ProductID = 22 _
                    Or MyHid.DeviceAttributes.ProductID = 21 Then

                    If Vid1.Locked Then
                        If GetFrameRateFX3(framerate) Then
                            If GetLineRatePreciseFX3(LineRate) Then
                                If framerate > 0 Then


                                    ' The FX3 frame rate register holds hundredths, so a raw 5994
                                    ' is shown as "@59.94"; this replaces any rate appended
                                    ' earlier.
                                    inputText = $"{Vid1.ActivesPixel}x{Vid1.ActiveLinesF0}@{framerate / 100:0.00}"

                                    GetLineRatePreciseFX3(LineRate)
                                    ' On this path the precise FX3 line rate is shown as read,
                                    ' without the 256/count conversion used for FPGA majors 3 and
                                    ' 4.
                                    labelText = $"{LineRate:0.00}"

                                End If
                            End If
                        End If
                    End If

                    If Vid2.Locked Then
                        If GetFrameRateFX32(framerate2) Then
                            If framerate2 > 0 Then
                                ' The second input also comes in hundredths, e.g. 2997 shows
                                ' "@29.97".
                                input2Text = $"{Vid2.ActivesPixel}x{Vid2.ActiveLinesF0}@{framerate2 / 100:0.00}"
                            End If
                        End If
                    End If

                ElseIf Vid1.Locked Then
                    If MyHid.DeviceAttributes.ProductID = 9 _
                        Or MyHid.DeviceAttributes.ProductID = 10 Then

                        ' Product IDs 9 and 10 reuse the frame rate from the SPI read above, which
                        ' shows as "@0.00" if that read supplied none.
                        inputText = $"{Vid1.ActivesPixel}x{Vid1.ActiveLinesF0}@{framerate:0.00}"

                    ElseIf GetLineRate(LineRate) Then

                        If LineRate > 0 Then
                            ' Here the count is scaled by 1 / (count × 10^-8); a count of 2000
                            ' gives 1 / 0.00002 = 50000.
                            Dim freq As Double = 1 / (LineRate * 10.0 ^ -8)
                            labelText = $"{freq:0.00}"
                        End If
                    End If

                End If
            End If

            lblVideoInputDetection2.Text = input2Text
            ' Both input labels are written even after a busy reply; they then show the size text,
            ' or their initial text, without any rate.
            lblVideoInputDetection.Text = inputText

            ' The listed product IDs expose two PIP windows, whose corner pixel and line positions
            ' are read as LSB/MSB register pairs.
            If MyHid.DeviceAttributes.ProductID = 13 _
            Or MyHid.DeviceAttributes.ProductID = 14 _
            Or MyHid.DeviceAttributes.ProductID = 15 Or MyHid.DeviceAttributes.ProductID = 20 Then
                GetFX3Register(FX3Register.REG_PIP0_TOP_PIX_LSB, pipBytes(0))
                GetFX3Register(FX3Register.REG_PIP0_TOP_PIX_MSB, pipBytes(1))
                ' Each pair is combined as MSB × 256 + LSB; an MSB of 7 and an LSB of &H80 give
                ' 1920.
                lbxTopPip0.Text = CStr((CType(pipBytes(1), UInt16) << 8) + pipBytes(0))

                GetFX3Register(FX3Register.REG_PIP0_TOP_LINE_LSB, pipBytes(0))
                GetFX3Register(FX3Register.REG_PIP0_TOP_LINE_MSB, pipBytes(1))
                lbyTopPip0.Text = CStr((CType(pipBytes(1), UInt16) << 8) + pipBytes(0))

                GetFX3Register(FX3Register.REG_PIP0_BOT_PIX_LSB, pipBytes(0))
                GetFX3Register(FX3Register.REG_PIP0_BOT_PIX_MSB, pipBytes(1))
                lbxBotPip0.Text = CStr((CType(pipBytes(1), UInt16) << 8) + pipBytes(0))

                GetFX3Register(FX3Register.REG_PIP0_BOT_LINE_LSB, pipBytes(0))
                GetFX3Register(FX3Register.REG_PIP0_BOT_LINE_MSB, pipBytes(1))
                lbyBotPip0.Text = CStr((CType(pipBytes(1), UInt16) << 8) + pipBytes(0))

                GetFX3Register(FX3Register.REG_PIP1_TOP_PIX_LSB, pipBytes(0))
                GetFX3Register(FX3Register.REG_PIP1_TOP_PIX_MSB, pipBytes(1))
                lbxTopPip1.Text = CStr((CType(pipBytes(1), UInt16) << 8) + pipBytes(0))

                GetFX3Register(FX3Register.REG_PIP1_TOP_LINE_LSB, pipBytes(0))
                GetFX3Register(FX3Register.REG_PIP1_TOP_LINE_MSB, pipBytes(1))
                lbyTopPip1.Text = CStr((CType(pipBytes(1), UInt16) << 8) + pipBytes(0))

                GetFX3Register(FX3Register.REG_PIP1_BOT_PIX_LSB, pipBytes(0))
                GetFX3Register(FX3Register.REG_PIP1_BOT_PIX_MSB, pipBytes(1))
                lbxBotPip1.Text = CStr((CType(pipBytes(1), UInt16) << 8) + pipBytes(0))

                GetFX3Register(FX3Register.REG_PIP1_BOT_LINE_LSB, pipBytes(0))
                GetFX3Register(FX3Register.REG_PIP1_BOT_LINE_MSB, pipBytes(1))
                lbyBotPip1.Text = CStr((CType(pipBytes(1), UInt16) << 8) + pipBytes(0))

                ' monitor UART
                GetFX3Register(FX3Register.REG_UART_BYTE_0, registerValue)
                ' Each of the 16 UART byte registers is shown as the character for its code, e.g.
                ' 65 shows "A".
                lblUart0.Text = Chr(registerValue)
                GetFX3Register(FX3Register.REG_UART_BYTE_1, registerValue)
                lblUart1.Text = Chr(registerValue)
                GetFX3Register(FX3Register.REG_UART_BYTE_2, registerValue)
                lblUart2.Text = Chr(registerValue)
                GetFX3Register(FX3Register.REG_UART_BYTE_3, registerValue)
                lblUart3.Text = Chr(registerValue)
                GetFX3Register(FX3Register.REG_UART_BYTE_4, registerValue)
                lblUart4.Text = Chr(registerValue)
                GetFX3Register(FX3Register.REG_UART_BYTE_5, registerValue)
                lblUart5.Text = Chr(registerValue)
                GetFX3Register(FX3Register.REG_UART_BYTE_6, registerValue)
                lblUart6.Text = Chr(registerValue)
                GetFX3Register(FX3Register.REG_UART_BYTE_7, registerValue)
                lblUart7.Text = Chr(registerValue)
                GetFX3Register(FX3Register.REG_UART_BYTE_8, registerValue)
                lblUart8.Text = Chr(registerValue)
                GetFX3Register(FX3Register.REG_UART_BYTE_9, registerValue)
                lblUart9.Text = Chr(registerValue)
                GetFX3Register(FX3Register.REG_UART_BYTE_10, registerValue)
                lblUart10.Text = Chr(registerValue)
                GetFX3Register(FX3Register.REG_UART_BYTE_11, registerValue)
                lblUart11.Text = Chr(registerValue)
                GetFX3Register(FX3Register.REG_UART_BYTE_12, registerValue)
                lblUart12.Text = Chr(registerValue)
                GetFX3Register(FX3Register.REG_UART_BYTE_13, registerValue)
                lblUart13.Text = Chr(registerValue)
                GetFX3Register(FX3Register.REG_UART_BYTE_14, registerValue)
                lblUart14.Text = Chr(registerValue)
                GetFX3Register(FX3Register.REG_UART_BYTE_15, registerValue)
                lblUart15.Text = Chr(registerValue)

            End If

            ' Add Macaddress
            If (isDevicePresent()) Then
                ' The MAC and IP registers are read only for the listed product IDs.
                If MyHid.DeviceAttributes.ProductID = 15 _
                    Or MyHid.DeviceAttributes.ProductID = 20 Or MyHid.DeviceAttributes.ProductID = 18 _
                    Or MyHid.DeviceAttributes.ProductID = 19 Or MyHid.DeviceAttributes.ProductID = 21 Then
                    GetFX3Register(FX3Register.REG_MAC_ADDR_0, macBytes(0))
                    GetFX3Register(FX3Register.REG_MAC_ADDR_1, macBytes(1))
                    GetFX3Register(FX3Register.REG_MAC_ADDR_2, macBytes(2))
                    GetFX3Register(FX3Register.REG_MAC_ADDR_3, macBytes(3))
                    GetFX3Register(FX3Register.REG_MAC_ADDR_4, macBytes(4))
                    GetFX3Register(FX3Register.REG_MAC_ADDR_5, macBytes(5))
                    ' The MAC is shown only if all six bytes are non-zero, as colon-separated hex
                    ' such as "00:1A:2B:3C:4D:5E"; otherwise the label keeps its old text.
                    If macBytes(0) <> 0 And macBytes(1) <> 0 And macBytes(2) <> 0 And macBytes(3) <> 0 And macBytes(4) <> 0 And macBytes(5) <> 0 Then
                        lblMacAddress.Text = String.Format("{0:X2}:{1:X2}:{2:X2}:{3:X2}:{4:X2}:{5:X2}", macBytes(0), macBytes(1), macBytes(2), macBytes(3), macBytes(4), macBytes(5))
                    End If
                    'Add IP Address
                    GetFX3Register(FX3Register.REG_IP_ADDR_0, ipBytes(0))
                    GetFX3Register(FX3Register.REG_IP_ADDR_1, ipBytes(1))
                    GetFX3Register(FX3Register.REG_IP_ADDR_2, ipBytes(2))
                    GetFX3Register(FX3Register.REG_IP_ADDR_3, ipBytes(3))
                    If ipBytes(0) <> 0 Or ipBytes(1) <> 0 Or ipBytes(2) <> 0 Or ipBytes(3) <> 0 Then
                        lblIpAddress.Text = String.Format("{0}.{1}.{2}.{3}", ipBytes(0), ipBytes(1), ipBytes(2), ipBytes(3))
                    End If
                End If
            End If


            labelText = "Device Not Detected"
            If (isDevicePresent()) Then

                ' A failed EDID read leaves "Device Not Detected" in the label.
                vErr = GetFX3Register(FX3Register.EDID_VERSION, registerValue)


                If vErr = ErrorCode.HID_ACK Then
                    If MyHid.DeviceAttributes.ProductID = 12 Or MyHid.DeviceAttributes.ProductID = 14 Or MyHid.DeviceAttributes.ProductID = 13 _
                        Or MyHid.DeviceAttributes.ProductID = 15 Or MyHid.DeviceAttributes.ProductID = 20 Then
                        labelText = $"{registerValue}"

                    Else
                        ' For other IDs running FX3 firmware older than major 4, EDID values below
                        ' 4 show "Unknown"; a failed version read leaves the major at 0, so this
                        ' branch applies then too.
                        If fx3VersionMajor < 4 Then
                            If registerValue >= 4 Then
                                labelText = $"{registerValue}"
                            Else
                                labelText = "Unknown"
                            End If
                        Else
                            labelText = $"{registerValue}"
                        End If
                    End If

                Else
                    valid4 = True
                End If
            End If
            lblEDIDVersion.Text = labelText

            ' USB PHY and link error counters
            If (isDevicePresent()) Then
                ' The PHY and link error counters are refreshed only while a device is present.
                DisplayPhyErrors()
                DisplayLinkErrors()
            End If

            If cbxResetLoop.Checked Then
                ' With the reset loop box ticked, every tick ends by resetting the FX3, so the
                ' next tick polls a freshly reset device.
                ResetFX3()
            End If

        Catch ex As Exception

        Finally
            ' Runs even when an exception ended the tick early, so the global and HID logging
            ' flags always return to their earlier values.
            EnableLog = savedEnableLog
            EnableDebugConsoleWrite = savedDebugConsoleWrite
            If MyHid IsNot Nothing Then
                MyHid.EnableLog = lastHidState

            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fills VideoInput from the second FPGA input's lock, width and height registers; the size and
    ''' lock fields are cleared first, and any exception is suppressed.
    ''' </summary>
    Public Function GetVideoInput2FPGA(ByRef VideoInput As VideoFormat) As ErrorCode
        Dim vErr As ErrorCode
        Dim bytes As Byte
        Try
            ' Zeroing first means a caller sees an unlocked, zero-size format if a later read
            ' returns early.
            VideoInput.ActiveLinesF0 = 0
            VideoInput.ActivesPixel = 0
            VideoInput.Locked = 0


            If (vErr = ErrorCode.HID_ACK) Then
                ' Video stream locked
                vErr = GetFX3Register(FX3Register.REG_VIDEO_GENERAL_2, bytes)
                ' Only bit 0 of the general register is kept as the lock flag.
                VideoInput.Locked = bytes And &H1

                vErr = GetFX3Register(FX3Register.REG_WIDTH_MSB_2, bytes)
                ' Width is MSB × 256 + LSB; an MSB of &H07 and an LSB of &H80 give 1920.
                VideoInput.ActivesPixel = CType((bytes And &HFF), UInt16) << 8
                vErr = GetFX3Register(FX3Register.REG_WIDTH_LSB_2, bytes)
                ' Any non-zero error code converts to True and ends the read, leaving the fields
                ' filled so far.
                If vErr Then
                    Return vErr
                End If
                VideoInput.ActivesPixel += bytes

                vErr = GetFX3Register(FX3Register.REG_HEIGHT_MSB_2, bytes)
                If vErr Then
                    Return vErr
                End If
                VideoInput.ActiveLinesF0 = CType((bytes And &HFF), UInt16) << 8
                vErr = GetFX3Register(FX3Register.REG_HEIGHT_LSB_2, bytes)
                If vErr Then
                    Return vErr
                End If
                VideoInput.ActiveLinesF0 += bytes

                ' These registers give no total line count, so TotalLine is set to the active
                ' height.
                VideoInput.TotalLine = VideoInput.ActiveLinesF0

            Else
                Return vErr
            End If
        Catch ex As Exception
            ' Supress execption
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as GetVideoInput2FPGA, but it reads the first input's registers;
    ''' GetVideoInput2FPGA must change in step with it.
    ''' </summary>
    Public Function GetVideoInputFPGA(ByRef VideoInput As VideoFormat) As ErrorCode
        Dim vErr As ErrorCode
        Dim bytes As Byte
        Try
            VideoInput.ActiveLinesF0 = 0
            VideoInput.ActivesPixel = 0
            VideoInput.Locked = 0


            If (vErr = ErrorCode.HID_ACK) Then
                ' Video stream locked
                vErr = GetFX3Register(FX3Register.REG_VIDEO_GENERAL, bytes)
                VideoInput.Locked = bytes And &H1

                vErr = GetFX3Register(FX3Register.REG_WIDTH_MSB, bytes)
                VideoInput.ActivesPixel = CType((bytes And &HFF), UInt16) << 8
                vErr = GetFX3Register(FX3Register.REG_WIDTH_LSB, bytes)
                If vErr Then
                    Return vErr
                End If
                VideoInput.ActivesPixel += bytes

                vErr = GetFX3Register(FX3Register.REG_HEIGHT_MSB, bytes)
                If vErr Then
                    Return vErr
                End If
                VideoInput.ActiveLinesF0 = CType((bytes And &HFF), UInt16) << 8
                vErr = GetFX3Register(FX3Register.REG_HEIGHT_LSB, bytes)
                If vErr Then
                    Return vErr
                End If
                VideoInput.ActiveLinesF0 += bytes

                VideoInput.TotalLine = VideoInput.ActiveLinesF0

            Else
                Return vErr
            End If
        Catch ex As Exception
            ' Supress execption
        End Try
    End Function

    ''' <summary>
    ''' Reads the format from the HDMI receiver over I2C: the lock bits, then 13-bit width and
    ''' height, then the total line count, halved at the end.
    ''' </summary>
    Public Function GetVideoInputI2C(ByRef VideoInput As VideoFormat) As ErrorCode
        Dim vErr As ErrorCode
        Dim bytes As Byte
        Try
            VideoInput.ActiveLinesF0 = 0
            VideoInput.ActivesPixel = 0
            VideoInput.Locked = 0

            ' All the I2C reads below go to the HDMI section address resolved here.
            Dim addr As Byte = GetHMDIRxMapAddress(HDMIRxMap.HDMI)

            vErr = GetFX3I2CRegister(addr, &H7, bytes)
            If vErr = ErrorCode.HID_ACK Then
                ' Video stream locked
                If Not (bytes And &HA0) = 0 Then
                    ' Either bit of mask &HA0 in register 7 counts as locked.
                    VideoInput.Locked = 1
                Else
                    VideoInput.Locked = 0
                    ' An unlocked input returns success with zero width and height, so callers
                    ' tell it apart by Locked rather than by the error code.
                    Return ErrorCode.HID_ACK
                End If
                ' The low 5 bits of register 7 are the width's high byte; &HA7 with register 8 at
                ' &H80 gives &H780 = 1920.
                VideoInput.ActivesPixel = CType((bytes And &H1F), UInt16) << 8
                vErr = GetFX3I2CRegister(addr, &H8, bytes)
                If vErr Then
                    Return vErr
                End If
                VideoInput.ActivesPixel += bytes

                vErr = GetFX3I2CRegister(addr, &H9, bytes)
                If vErr Then
                    Return vErr
                End If
                VideoInput.ActiveLinesF0 = CType((bytes And &H1F), UInt16) << 8
                vErr = GetFX3I2CRegister(addr, &HA, bytes)
                If vErr Then
                    Return vErr
                End If
                VideoInput.ActiveLinesF0 += bytes

                ' This requires us to access the I2C test script
                ' for proper handshaking

                vErr = GetFX3I2CRegister(addr, &HB, bytes)
                If vErr Then
                    Return vErr
                End If
                ' Force read to current field on the event of interlace
                vErr = GetFX3I2CRegister(addr, &HC, bytes)
                If vErr Then
                    Return vErr
                End If

                VideoInput.TotalLine = 0
                vErr = GetFX3I2CRegister(addr, &H26, bytes)
                If vErr Then
                    Return vErr
                End If
                ' Total lines use 6 high bits from &H26 plus &H27; &H08 and &HCA give &H8CA =
                ' 2250.
                VideoInput.TotalLine = CType((bytes And &H3F), UInt16) << 8
                vErr = GetFX3I2CRegister(addr, &H27, bytes)
                If vErr Then
                    Return vErr
                End If
                VideoInput.TotalLine += bytes
                ' The count is halved, so 2250 becomes 1125.
                VideoInput.TotalLine /= 2

            Else
                Return vErr
            End If
        Catch ex As Exception
            ' Supress execption
        End Try
    End Function

End Class
