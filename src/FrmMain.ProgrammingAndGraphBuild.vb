' Drives the capture dongle's programming and the form's DirectShow preview. Register helpers read
' or write FX3 and FPGA registers over HID, and each non-ACK reply becomes an early return or a
' message box. The reset and full programming paths then poll isDevicePresent for up to 10 s so
' the device can come back, and re-open it with FindTheHid. The EDID save, SHA and full
' programming handlers turn off controls and logging first and turn them back on in Finally
' blocks, so each of their exit paths leaves the UI usable. The graph helpers list capture devices
' into combo boxes, pick the allowed device, and break and rebuild graph1, graph2 and graphAudio.
Imports DirectShowLib
Imports DirectShowLib.DES
Imports USB3Debugger.CommandBuilder
Imports USB3Debugger.GENIE1080P
Imports USB3Debugger.Utils.MiscUtils
Imports USB3Debugger.Utils
Imports USB3Debugger.HIDCommand
Imports VBLibraries.Utils.BaseUtility.Time

Partial Friend Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the input width and height from two byte pairs and the lock flag from bit 0. The
    ''' first non-ACK register read is returned at once, and later fields keep the zeros set below.
    ''' Example: width MSB &amp;H07 and LSB &amp;H80 give (7 &lt;&lt; 8) + 128 = 1920.
    ''' </summary>
    Public Function GetVideoInputFX3(ByRef VideoInput As HIDCommand.VideoFormat) As ErrorCode
        Dim tmpRegValue As Byte
        Dim _error As ErrorCode
        Try
            ' Clearing the fields first means a caller that gets an error back never sees values
            ' left from an earlier call.
            VideoInput.ActiveLinesF0 = 0
            VideoInput.ActivesPixel = 0
            VideoInput.Locked = 0

            '--- GET VideoInput.ActivesPixel
            _error = GetFX3Register(FX3Register.REG_WIDTH_MSB, tmpRegValue)
            If (_error = ErrorCode.HID_ACK) Then
                ' Widening to UShort before the shift keeps the high byte. The largest result,
                ' &HFF00 plus &HFF, still fits in 16 bits.
                VideoInput.ActivesPixel = CUShort(tmpRegValue) << 8
            Else
                Return _error
            End If

            _error = GetFX3Register(FX3Register.REG_WIDTH_LSB, tmpRegValue)
            If (_error = ErrorCode.HID_ACK) Then
                VideoInput.ActivesPixel += tmpRegValue
            Else
                Return _error
            End If

            '--- GET VideoInput.ActiveLinesF0
            _error = GetFX3Register(FX3Register.REG_HEIGHT_MSB, tmpRegValue)
            If (_error = ErrorCode.HID_ACK) Then
                VideoInput.ActiveLinesF0 = CUShort(tmpRegValue) << 8
            Else
                Return _error
            End If

            _error = GetFX3Register(FX3Register.REG_HEIGHT_LSB, tmpRegValue)
            If (_error = ErrorCode.HID_ACK) Then
                VideoInput.ActiveLinesF0 += tmpRegValue
            Else
                Return _error
            End If

            _error = GetFX3Register(FX3Register.REG_VIDEO_GENERAL, tmpRegValue)
            If (_error = ErrorCode.HID_ACK) Then
                ' Only bit 0 counts: &H03 gives Locked = 1 and &H02 gives 0.
                If (tmpRegValue And &H1) Then
                    VideoInput.Locked = 1
                Else
                    VideoInput.Locked = 0
                End If
            Else
                Return _error
            End If

            Return _error

        Catch ex As Exception
        End Try
    End Function

    Private Sub SelectVideoInput(ByVal videoInputNumber As Integer)
        Try
            ' The input number is narrowed to Byte, so a value outside 0 to 255 raises an overflow
            ' that the empty Catch swallows.
            SetFX3Register(FX3Command.FX3_CMD_SET_ANALOG_INPUT, CType(videoInputNumber, Byte))
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ResetFX3()
        Try
            ' Register 255 with value 1 is the same write that ProgramSHA and
            ' btnProgramBlank_Click issue before the device is waited for again.
            SetFX3Register(255, &H1)

            Dim tmpIntValue As Integer = 2000
            ' This fixed 2 s pause comes before any polling. The 10 s deadline below starts only
            ' after it, so the whole wait can run to about 12 s.
            Wait(tmpIntValue)

            Dim TimeoutValue As ULong = GetTickCount() + 10000
            Dim _DevicePresent As Boolean = False
            ' Polls every 50 ms until isDevicePresent reports the device or the tick count passes
            ' the deadline. On timeout the loop just ends and FindTheHid still runs.
            Do Until (_DevicePresent OrElse (GetTickCount() >= TimeoutValue))
                _DevicePresent = isDevicePresent()
                tmpIntValue = 50
                Wait(tmpIntValue)
            Loop

            Try
                ' An exception while finding the HID is shown and ends the reset.
                FindTheHid(False)
            Catch ex As Exception
                DisplayException(Name, ex)
                Exit Sub
            Finally
                If myDeviceDetected = False Then
                End If
            End Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnResetFX3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetFX3.Click
        ResetFX3()
    End Sub

    Public Sub DebugWriteLine(ByVal message As String)
    End Sub

    ''' <summary>
    ''' Reads 256 EDID bytes, registers 0 to 255, one I2C read per byte from the address
    ''' GetHMDIRxMapAddress gives for the EDID map, and writes them in order to the chosen .bin
    ''' file. Controls and logging are off while the dialog is open too. Finally turns them back on
    ''' after a cancel, an error or success.
    ''' </summary>
    Private Sub btnSaveEDID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveEDID.Click
        Try
            Dim _ErrorCode As ErrorCode

            Dim tmpID As Byte = 0
            Dim tmpValue As Byte = 0
            Dim EdidAddress As Byte = GetHMDIRxMapAddress(HDMIRxMap.EDID)


            Dim Dial As New SaveFileDialog
            Dial.Title = "Save EDID to"
            Dial.Filter = "(*.bin)|*.bin"
            EnableLog = False
            EnableControl(False)
            If (Dial.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                ' FileMode.Create replaces any existing file of that name, so a failed read later
                ' leaves a shorter file in its place.
                Dim tmpBinaryWriter As IO.BinaryWriter = _
                     New IO.BinaryWriter(IO.File.Open(Dial.FileName, IO.FileMode.Create), System.Text.Encoding.Default)

                For tmpIndex As Integer = 0 To 255

                    ' tmpIndex stays within 0 to 255, so CByte cannot overflow.
                    _ErrorCode = GetFX3I2CRegister(EdidAddress, CByte(tmpIndex), tmpValue)
                    If (_ErrorCode = ErrorCode.HID_ACK) Then
                        tmpBinaryWriter.Write(tmpValue)
                    Else
                        ' On the first failed read the file is closed holding only the bytes read
                        ' so far, and Exit Sub still runs the Finally.
                        MessageBoxHIDErrorCode(_ErrorCode, RequestType.Unspecified)
                        tmpBinaryWriter.Close()
                        tmpBinaryWriter = Nothing
                        Exit Sub
                    End If

                Next

                tmpBinaryWriter.Close()
                tmpBinaryWriter = Nothing
            End If

        Catch ex As Exception
            MsgBox(ex.ToString())
        Finally
            EnableLog = True
            EnableControl(True)
        End Try
    End Sub

    Private Sub btnLowPower_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim _ErrorCode As ErrorCode
            Dim _RegID As Byte = FX3Command.FX3_CMD_LOW_POWER
            Dim _RegValue As Byte = 0

            ' Value 0 is written to the FX3_CMD_LOW_POWER command. btHIGHPower_Click writes 1 to
            ' the same command.
            _ErrorCode = SetFX3Register(_RegID, _RegValue)
            If (_ErrorCode <> ErrorCode.HID_ACK) Then
                MessageBoxHIDErrorCode(_ErrorCode, RequestType.Write)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    Private Sub btHIGHPower_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim _RegID As Byte = FX3Command.FX3_CMD_LOW_POWER
            Dim _RegValue As Byte = 1

            ' Unlike btnLowPower_Click, the returned code is not checked, so a non-ACK reply shows
            ' nothing.
            SetFX3Register(_RegID, _RegValue)

        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Writes 1 and then 0 to FPGA register 0/&amp;H55, waits 100 ms, and passes the six bytes to
    ''' SetFX3I2CWrite with &amp;H10 and 1. It returns True whatever the writes report.
    ''' </summary>
    Public Function ProgramBLE() As Boolean
        Dim page As Byte = 0
        Dim address As Byte = 1
        Dim _error As HIDCommand.ErrorCode
        Dim tmpByte() As Byte = {&H38, 0, 0, &HC7, &HFF, &H17}
        page = 0
        address = &H55
        _error = SetFPGARegister(page, address, 1)
        _error = SetFPGARegister(page, address, 0)
        Wait(100)
        _error = SetFX3I2CWrite(&H10, 1, tmpByte)
        Return True
    End Function
    ''' <summary>
    ''' Writes 0, &amp;H60, &amp;H20 and &amp;H30 in turn to FPGA page 0, address 1. It stops with a
    ''' message and False at the first non-ACK reply, and a 20 ms pause follows the &amp;H60 and
    ''' &amp;H20 writes. It then steps pgsSHAUpdate through 20, 40, 60 and 80 with 250 ms after
    ''' each, about 1 s in all, before the register 255 write and the final 100.
    ''' </summary>
    Public Function ProgramSHA() As Boolean
        Dim page As Byte = 0
        Dim address As Byte = 1
        Dim _error As HIDCommand.ErrorCode

        _error = SetFPGARegister(page, address, 0)
        If _error = ErrorCode.HID_ACK Then
        Else
            MessageBoxHIDErrorCode(_error, RequestType.Unspecified)
            Return False
        End If


        _error = SetFPGARegister(page, address, &H60)
        If _error = ErrorCode.HID_ACK Then
        Else

            MessageBoxHIDErrorCode(_error, RequestType.Unspecified)
            Return False
        End If

        Wait(20)


        '---------------------------------------------------------------------------
        _error = SetFPGARegister(page, address, &H20)
        If _error = ErrorCode.HID_ACK Then
        Else
            MessageBoxHIDErrorCode(_error, RequestType.Unspecified)
            Return False
        End If

        Wait(20)


        '---------------------------------------------------------------------------
        _error = SetFPGARegister(page, address, &H30)
        If _error = ErrorCode.HID_ACK Then
        Else

            MessageBoxHIDErrorCode(_error, RequestType.Unspecified)
            Return False
        End If
        ' ProgramSHA only sets Value. Both callers make the bar visible beforehand and hide it
        ' again in their Finally.
        pgsSHAUpdate.Value = 20

        Wait(250)
        pgsSHAUpdate.Value = 40

        Wait(250)
        pgsSHAUpdate.Value = 60

        Wait(250)
        pgsSHAUpdate.Value = 80

        Wait(250)


        ' The result of this write is ignored, so True is returned whatever it reports.
        ' btnProgramBlank_Click waits for the device to reappear after this call.
        Call SetFX3Register(255, 1)
        pgsSHAUpdate.Value = 100

        Return True

    End Function
    ''' <summary>
    ''' The Boolean from ProgramSHA is ignored here, since ProgramSHA has already shown any failure.
    ''' Finally hides the bar and restores the label, log flag and controls either way.
    ''' </summary>
    Private Sub btnProgramSHA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProgramSHA.Click

        EnableControl(False)
        pgsSHAUpdate.Value = 0
        pgsSHAUpdate.Visible = True
        EnableLog = False
        Try

            Dim page As Byte = 0
            Dim address As Byte = 1
            lblSHAUpdate.Text = "Programming..."

            ProgramSHA()


        Catch ex As Exception

            MsgBox(ex.ToString())
        Finally
            lblSHAUpdate.Text = ""
            EnableLog = True
            pgsSHAUpdate.Visible = False
            EnableControl(True)
        End Try

    End Sub

    Private Sub btnVerifySHA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVerifySHA.Click
        Try

            Dim page As Byte = 3
            Dim address As Byte = 4
            Dim value As Byte = 0

            Dim _error As HIDCommand.ErrorCode
            ' Page 3, address 4 is the same register btnProgramBlank_Click reads after SHA
            ' programming. Bit 0 set means OK, so &H01 passes and &H02 fails.
            _error = GetFPGARegister(page, address, value)
            If _error = ErrorCode.HID_ACK Then
                If (value And 1) Then
                    MsgBox("SHA OK!")
                Else
                    MsgBox("SHA Failed!")
                End If
            Else
                MessageBoxHIDErrorCode(_error, RequestType.Unspecified)
            End If
        Catch ex As Exception

            MsgBox(ex.ToString())
        End Try
    End Sub

    Private Sub btnBrowseFX3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseFX3.Click
        Dim Dial As New OpenFileDialog
        Dial.Title = "Select FX3 image file to program"
        Dial.Filter = "(*.img)|*.img"
        ' Starting from the textbox path opens the dialog there. Assigning the chosen path fires
        ' txtFX3Firmware_TextChanged, which saves it to My.Settings.
        Dial.FileName = txtFX3Firmware.Text
        If (Dial.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            txtFX3Firmware.Text = Dial.FileName
        End If
    End Sub

    Private Sub btnFPGABrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFPGABrowse.Click
        Dim Dial As New OpenFileDialog
        Dial.Title = "Select FPGA bitstream file to program"
        Dial.Filter = "(*.bin)|*.bin|(*.bit)|*.bit"
        Dial.FileName = txtFPGABitstream.Text
        If (Dial.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            txtFPGABitstream.Text = Dial.FileName
        End If
    End Sub

    Private Sub btnEDIDBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEDIDBrowse.Click
        Dim Dial As New OpenFileDialog
        Dial.Title = "Select EDID file to program"
        Dial.Filter = "(*.bin)|*.bin"
        Dial.FileName = txtEDIDBin.Text
        If (Dial.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            txtEDIDBin.Text = Dial.FileName
        End If
    End Sub

    Private Sub txtFX3Firmware_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFX3Firmware.TextChanged
        ' Settings are saved on every change, keystrokes included. btnProgramBlank_Click reads
        ' EEPROMFX3 back for the RAM download, so it matches the textbox used for SPI programming.
        My.Settings.EEPROMFX3 = txtFX3Firmware.Text
        My.Settings.Save()
    End Sub

    Private Sub txtFPGABitstream_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFPGABitstream.TextChanged
        My.Settings.EEPROMFPGA = txtFPGABitstream.Text
        My.Settings.Save()
    End Sub

    Private Sub txtEDIDBin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEDIDBin.TextChanged
        My.Settings.EEPROMEDID = txtEDIDBin.Text
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Runs the full programming sequence. It loads the FX3 firmware into RAM and waits up to 10 s
    ''' for the device. For each checked box it erases and programs the FX3, FPGA and EDID flash
    ''' regions, then issues the register 255 write and waits for the device again. If SHA is
    ''' checked it runs ProgramSHA and checks bit 0 of page 3, address 4. Any failure exits at once,
    ''' skipping later stages.
    ''' </summary>
    Private Sub btnProgramBlank_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProgramBlank.Click
        EnableControl(False)
        ' The checkboxes are locked for the run, so the stages they select cannot change while it
        ' is being read stage by stage below.
        cbxEnableEDID.Enabled = False
        cbxEnableFPGA.Enabled = False
        cbxEnableFX3.Enabled = False
        cbxEnableSHA.Enabled = False


        enableButton(btnProgramBlank, False)
        pgsSPIFlashUpdate.Value = 0
        If (cbxEnableFX3.Checked) Then
            pgsSPIFlashUpdate.Visible = True
        End If
        pgsSPIFPGAUpdate.Value = 0
        If (cbxEnableFPGA.Checked) Then
            pgsSPIFPGAUpdate.Visible = True
        End If
        pgsSPIEDIDUpdate.Value = 0
        If (cbxEnableEDID.Checked) Then
            pgsSPIEDIDUpdate.Visible = True
        End If

        pgsSHAUpdate.Value = 0
        If (cbxEnableSHA.Checked) Then
            pgsSHAUpdate.Visible = True
        End If

        EnableLog = False
        Dim tmpEnableDebugConsoleWrite As Boolean = EnableDebugConsoleWrite
        ' Captured again below. The Finally writes it back to MyHid.EnableLog on every exit.
        Dim tmpHIDEnableLog As Boolean = MyHid IsNot Nothing AndAlso MyHid.EnableLog
        Try
            ' Unlike ResetFX3, there is no fixed pause before polling. The 10 s deadline starts as
            ' soon as the download call returns.
            DowloadFx3FirmwareToRAM(My.Settings.EEPROMFX3)

            Dim _error As HIDCommand.ErrorCode

            Dim TimeoutValue As ULong = GetTickCount() + 10000
            Dim _DevicePresent As Boolean = False
            Dim tmpIntValue As Integer
            Do Until (_DevicePresent OrElse (GetTickCount() >= TimeoutValue))
                _DevicePresent = isDevicePresent()
                tmpIntValue = 50
                Wait(tmpIntValue)
            Loop
            ' On timeout the run stops here, and the Finally still restores the UI and log flags.
            If _DevicePresent = False Then
                MsgBox("Device not detected!")
                Exit Sub
            End If
            Try
                FindTheHid(False)
            Catch ex As Exception
                DisplayException(Name, ex)
                Exit Sub
            Finally
                If myDeviceDetected = False Then
                End If
            End Try

            EnableControl(False)
            If (Not MyHid Is Nothing) Then
                tmpHIDEnableLog = MyHid.EnableLog
                MyHid.EnableLog = False
            End If
            ' Debug console output stays off for the flash stages. Its earlier value, captured
            ' before the Try, is put back in Finally.
            EnableDebugConsoleWrite = False

            If (cbxEnableFX3.Checked) Then


                lblFX3EEPROMProg.Text = "Erasing..."
                ' Erase and program share one progress bar. The erase uses the location from
                ' GetDeviceSPILocation, while programming writes to
                ' CommandBuilder.FX3FirmwareInM25P80. Either step returning False ends the run.
                If (SPILocationErase(GetDeviceSPILocation(SPILocationDesc.FX3), pgsSPIFlashUpdate) = False) Then
                    Exit Sub
                End If
                lblFX3EEPROMProg.Text = "Programming..."
                If SPILocationProgramFromFile(CommandBuilder.FX3FirmwareInM25P80, pgsSPIFlashUpdate, txtFX3Firmware.Text) Then
                Else
                    Exit Sub
                End If
                lblFX3EEPROMProg.Text = ""
            End If

            If (cbxEnableFPGA.Checked) Then
                ' The FPGA download is stopped, and must be acknowledged, before its flash region
                ' is erased. A non-ACK is reported as a read error and ends the run.
                _error = StopFPGADownload()
                If _error = ErrorCode.HID_ACK Then
                Else
                    MessageBoxHIDErrorCode(_error, RequestType.Read)
                    Exit Sub
                End If

                lblFPGAUpdateProg.Text = "Erasing..."
                If SPILocationErase(GetDeviceSPILocation(SPILocationDesc.FPGA), pgsSPIFPGAUpdate) = False Then
                    Exit Sub
                End If
                lblFPGAUpdateProg.Text = "Programming..."
                If SPILocationProgramFromFile(GetDeviceSPILocation(SPILocationDesc.FPGA), pgsSPIFPGAUpdate, txtFPGABitstream.Text) Then
                Else
                    Exit Sub
                End If
            End If

            If (cbxEnableEDID.Checked) Then
                lblEDIDProgress.Text = "Erasing..."
                ' The EDID file goes to the SPI location for SPILocationDesc.EDID. A failed erase
                ' or program ends the run, with the earlier checked stages already written.
                If (SPILocationErase(GetDeviceSPILocation(SPILocationDesc.EDID), pgsSPIEDIDUpdate)) = False Then
                    Exit Sub
                End If
                lblEDIDProgress.Text = "Programming..."
                If SPILocationProgramFromFile(GetDeviceSPILocation(SPILocationDesc.EDID), pgsSPIEDIDUpdate, txtEDIDBin.Text) Then

                Else
                    Exit Sub
                End If
            End If
            ' This write runs even when no stage box was checked, and its result is not checked.
            ' The 2 s pause and 10 s poll that follow match ResetFX3.
            Call SetFX3Register(255, 1)


            Wait(2000)
            TimeoutValue = GetTickCount() + 10000
            _DevicePresent = False
            Do Until (_DevicePresent OrElse (GetTickCount() >= TimeoutValue))
                _DevicePresent = isDevicePresent()
                tmpIntValue = 50
                Wait(tmpIntValue)
            Loop

            If _DevicePresent = False Then
                MsgBox("Device not detected!")
                Exit Sub
            End If
            Try
                FindTheHid(False)
            Catch ex As Exception
                DisplayException(Name, ex)
                Exit Sub
            Finally
                If myDeviceDetected = False Then
                End If
            End Try
            EnableControl(False)

            If (cbxEnableSHA.Checked) Then
                ' ProgramSHA shows its own error and returns False on a non-ACK reply. It ends
                ' with the same register 255 write, hence another wait for the device below.
                If ProgramSHA() = False Then
                    Exit Sub
                End If
                Wait(2000)
                TimeoutValue = GetTickCount() + 10000
                _DevicePresent = False
                Do Until (_DevicePresent OrElse (GetTickCount() >= TimeoutValue))
                    _DevicePresent = isDevicePresent()
                    tmpIntValue = 50
                    Wait(tmpIntValue)
                Loop

                If _DevicePresent = False Then
                    MsgBox("Device not detected!")
                    Exit Sub
                End If
                Try
                    FindTheHid(False)
                Catch ex As Exception
                    DisplayException(Name, ex)
                    Exit Sub
                Finally
                    If myDeviceDetected = False Then
                    End If
                End Try
                EnableControl(False)
                Dim page As Byte = 3
                Dim address As Byte = 4
                Dim value As Byte = 0

                ' Reads the same register and bit 0 as btnVerifySHA_Click, now on the reconnected
                ' device.
                _error = GetFPGARegister(page, address, value)
                If _error = ErrorCode.HID_ACK Then
                End If
                ' If the register read is not acknowledged, value stays 0 and the failure message
                ' is shown.
                If (value And 1) Then
                    MsgBox("Dongle Programmed!")
                Else
                    MsgBox("SHA verification Failed!")
                End If
            Else
                ' With SHA unchecked, success is reported without any register read.
                MsgBox("Dongle Programmed!")
            End If


        Catch ex As Exception

            MsgBox(ex.ToString())
        Finally
            ' Runs on every exit, each Exit Sub above included, so a failed stage still clears the
            ' labels, restores the log flags, hides the bars and re-enables the controls.
            lblFX3EEPROMProg.Text = ""
            lblFPGAUpdateProg.Text = ""
            lblEDIDProgress.Text = ""
            EnableLog = True
            If (Not MyHid Is Nothing) Then
                ' tmpHIDEnableLog holds the value read when MyHid was found again. If the run
                ' stopped before that, it holds the value captured before the Try.
                MyHid.EnableLog = tmpHIDEnableLog
            End If
            EnableDebugConsoleWrite = tmpEnableDebugConsoleWrite
            pgsSPIFlashUpdate.Visible = False
            pgsSPIFPGAUpdate.Visible = False
            pgsSPIEDIDUpdate.Visible = False
            pgsSHAUpdate.Visible = False

            EnableControl(True)
            enableButton(btnProgramBlank, True)
            cbxEnableEDID.Enabled = True
            cbxEnableFPGA.Enabled = True
            cbxEnableFX3.Enabled = True
            cbxEnableSHA.Enabled = True
        End Try

    End Sub
#Region "Player Functionalities"

    ''' <summary>
    ''' The left 154 pixels are kept free and the rest is split between GroupBox16 and GroupBox5.
    ''' Example: width 1000 gives (1000 - 154) / 2 = 423, so GroupBox5 starts at 577. Width 1001
    ''' gives 423.5, which CInt rounds to the even 424.
    ''' </summary>
    Private Sub FrmMain_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.GroupBox16.Location = New Point(154, 0)
        Me.GroupBox16.Width = CInt((Me.Size.Width - 154) / 2)
        Me.GroupBox16.Height = Me.btnPlay.Location.Y - 10

        If Not graph1 Is Nothing Then

            ' Each graph gets its picture box position and client size, so its video window
            ' follows the new layout. A graph not yet created is skipped.
            graph1.VideoWindowResized(pbxCapture.Location.X, pbxCapture.Location.Y, pbxCapture.ClientSize.Width, pbxCapture.ClientSize.Height)
        End If


        Me.GroupBox5.Location = New Point(CInt(154 + ((Me.Size.Width - 154) / 2)), 0)
        Me.GroupBox5.Width = CInt((Me.Size.Width - 154) / 2)
        Me.GroupBox5.Height = Me.btnPlay.Location.Y - 10

        If Not graph2 Is Nothing Then

            graph2.VideoWindowResized(pbxCapture2.Location.X, pbxCapture2.Location.Y, pbxCapture2.ClientSize.Width, pbxCapture2.ClientSize.Height)
        End If
    End Sub

    ''' <summary>
    ''' Only graph1 is stopped and has its interfaces closed. graph2 and graphAudio are left as they
    ''' are.
    ''' </summary>
    Private Sub KillTheGraph()
        If Not graph1 Is Nothing Then
            graph1.Play(False)
            graph1.closeinterfaces()
        End If
    End Sub

    Private Sub ListVideoCaptureDeviceInCombobox()
        Try

            Dim i As Integer
            ' Row 0 of the returned array holds device names, one per column, so the loop runs
            ' over dimension 1. An array with no columns leaves the list empty and nothing
            ' selected.
            Dim a(,) As String = DSVideoGraph.ListVideoCaptureDevice()
            Dim NewLastIndex As Integer = 0
            cbxDevice.Items.Clear()
            For i = 0 To a.GetUpperBound(1)
                Me.cbxDevice.Items.Add(a(0, i))
            Next
            ' NewLastIndex is never changed from 0, so the first device is selected after every
            ' refresh.
            If cbxDevice.Items.Count > 0 Then cbxDevice.SelectedIndex = NewLastIndex

        Catch ex As Exception

        End Try


    End Sub

    Private Sub ListVideoCaptureDeviceInCombobox2()
        Try

            Dim i As Integer
            Dim a(,) As String = DSVideoGraph.ListVideoCaptureDevice()
            Dim NewLastIndex As Integer = 0
            cbxDevice2.Items.Clear()
            For i = 0 To a.GetUpperBound(1)
                Me.cbxDevice2.Items.Add(a(0, i))
            Next
            If cbxDevice2.Items.Count > 0 Then cbxDevice2.SelectedIndex = NewLastIndex

        Catch ex As Exception

        End Try

    End Sub


    Private Sub ListAudioCaptureDeviceInCombobox()

        Dim i As Integer
        ' Unlike the video lists, there is no Try here, so an exception from the listing or
        ' indexing reaches the caller.
        Dim a(,) As String = DSAudioGraph.ListAudioCaptureDevice()
        cbxAudioDevice.Items.Clear()
        For i = 0 To a.GetUpperBound(1)
            Me.cbxAudioDevice.Items.Add(a(0, i))
        Next
        If cbxAudioDevice.Items.Count > 0 Then cbxAudioDevice.SelectedIndex = 0

    End Sub

    Private Sub ListAudioRendererInCombobox()

        Dim i As Integer
        Dim a(,) As String = DSAudioGraph.ListAudioRendererDevice()
        cbxAudioRender.Items.Clear()
        For i = 0 To a.GetUpperBound(1)
            Me.cbxAudioRender.Items.Add(a(0, i))
        Next
        If cbxAudioRender.Items.Count > 0 Then cbxAudioRender.SelectedIndex = 0

    End Sub


    ''' <summary>
    ''' Returns True at the first device whose row 1 GUID equals ALLOWED_DEVICE, and stores that
    ''' device's row 0 name in SelectedVideoFilterName. Otherwise the name stays empty, which makes
    ''' BuildVideoGraph do nothing.
    ''' </summary>
    Private Function VerifyForGENIE1080P() As Boolean
        Dim c(,) As String = DSVideoGraph.ListVideoCaptureDevice()
        SelectedVideoFilterName = ""
        For i = 0 To c.GetUpperBound(1)
            ' Parsing through Guid compares values, not text layout, since both sides go through
            ' ToString. A row 1 entry that is not a GUID makes the constructor throw, and nothing
            ' here catches it.
            Dim tmpGuid As Guid = New Guid(c(1, i))
            If tmpGuid.ToString() = ALLOWED_DEVICE.ToString() Then
                SelectedVideoFilterName = c(0, i)
                Return True
            End If
        Next


        Return False
    End Function

    ''' <summary>
    ''' BreakTheGraph is called only on a built graph, whereas BuildVideoGraph calls it on any
    ''' existing graph1.
    ''' </summary>
    Private Sub BreakGraph()
        If Not graph1 Is Nothing Then
            If graph1.isGraphBuilded Then
                graph1.BreakTheGraph()
            End If
        End If
    End Sub
    Private Sub BreakGraph2()
        If Not graph2 Is Nothing Then
            If graph2.isGraphBuilded Then
                graph2.BreakTheGraph()
            End If
        End If
    End Sub

    Private Sub BreakAudioGraph()
        If Not graphAudio Is Nothing Then
            If graphAudio.isGraphBuilded Then
                graphAudio.BreakTheGraph()
            End If
        End If
    End Sub


    'Build graph is very important!
    Private Sub BuildVideoGraph()

        If Not (SelectedVideoFilterName = "") Then 'Check if a filter has been selected!

            ' The existing graph is broken before the check below, whether it is then reused or
            ' replaced.
            If Not graph1 Is Nothing Then
                graph1.BreakTheGraph()
            End If

            ' This is true whenever graph1 is Nothing, the checkbox is clear or its OutputType is
            ' PictureBox, and then a new DSVideoGraph replaces the old one. Only a graph already
            ' on the external window is reused for the external window.
            If (graph1 Is Nothing) OrElse (Not cbxExternalWindow.Checked) OrElse (graph1.OutputType = DSVideoGraph.WindowType.PictureBox) Then
                ' The external frmVideo is created once and kept. Switching back to the picture
                ' box only hides it, so later builds get the same Handle.
                If (form1 Is Nothing) AndAlso cbxExternalWindow.Checked Then
                    form1 = New frmVideo
                    form1.Text = "Video"
                ElseIf (Not form1 Is Nothing) AndAlso Not cbxExternalWindow.Checked Then
                    form1.Hide()
                End If

                If Not cbxExternalWindow.Checked Then


                    graph1 = New DSVideoGraph("SYRILIA", pbxCapture)
                Else

                    graph1 = New DSVideoGraph("SYRILIA", form1.Handle)
                End If
            End If

            ' The analyzer flag is set before BuildTheGraph, and getselectedformat runs only after
            ' the build.
            graph1.UseAnalyzerFilter = cbxUseanalyser.Checked
            graph1.BuildTheGraph(SelectedVideoFilterName)
            getselectedformat()

        End If
    End Sub

    'Build graph is very important!
    Private Sub BuildVideoGraph2()

        If Not (SelectedVideoFilterName2 = "") Then 'Check if a filter has been selected!

            If Not graph2 Is Nothing Then
                graph2.BreakTheGraph()
            End If

            If (graph2 Is Nothing) OrElse (Not cbxExternalWindow2.Checked) OrElse (graph2.OutputType = DSVideoGraph.WindowType.PictureBox) Then
                If (form2 Is Nothing) AndAlso cbxExternalWindow2.Checked Then
                    form2 = New frmVideo
                    form2.Text = "Video"
                ElseIf (Not form2 Is Nothing) AndAlso Not cbxExternalWindow2.Checked Then
                    form2.Hide()
                End If

                If Not cbxExternalWindow2.Checked Then


                    graph2 = New DSVideoGraph("SYRILIA", pbxCapture2)
                Else

                    graph2 = New DSVideoGraph("SYRILIA", form2.Handle)
                End If
            End If

            ' Unlike BuildVideoGraph, no analyzer flag is set on graph2 before it is built.
            graph2.BuildTheGraph(SelectedVideoFilterName2)
            getselectedformat2()

        End If
    End Sub

    'Build graph is very important!
    Private Sub BuildAudioGraph()

        If Not (SelectedAudioFilterName = "") Then 'Check if a filter has been selected!

            If Not graphAudio Is Nothing Then
                graphAudio.BreakTheGraph()
            End If


            ' graphAudio is created once with the form's handle and then reused. Only the device
            ' and renderer names change between builds, and both are set before BuildTheGraph.
            If (graphAudio Is Nothing) Then
                graphAudio = New DSAudioGraph("SYRILIA Audio", Me.Handle)
            End If

            graphAudio.SelectedAudioDev = SelectedAudioFilterName
            graphAudio.SelectedAudioRender = SelectedAudioRendererName
            graphAudio.BuildTheGraph()
        End If

    End Sub


#End Region


End Class
