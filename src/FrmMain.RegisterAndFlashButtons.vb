' Handles the main form's HID actions: reading and writing single FX3 and FPGA registers, and
' erasing, programming, verifying and dumping the FX3 and FPGA images held in SPI flash. The
' register handlers check hex text from text boxes and call GetFX3Register/SetFX3Register or
' GetFPGARegister/SetFPGARegister. Any non-ACK result goes to MessageBoxHIDErrorCode. The flash
' handlers share one pattern: disable controls and logging, show a progress bar, pick a file, and
' run an SPILocation erase, program, verify or save routine on a location from
' GetDeviceSPILocation. A Finally block then restores the UI. The FPGA flash actions first call
' StopFPGADownload, and cbxAddressOffset chooses between the FPGA and FPGA2 locations.
Imports VBLibraries
Imports VBLibraries.Utils
Imports VBLibraries.HIDDevice
Imports System.Runtime.InteropServices
Imports VBLibraries.USBDevice
Imports System.Drawing.Drawing2D
Imports System.IO
Imports VBLibraries.Utils.BaseUtility
Imports USB3Debugger.HIDCommand
Imports System.Drawing

Partial Friend Class FrmMain
    Inherits System.Windows.Forms.Form

    'Hid used for HID device


#Region "FX3 Register access using HID"

    ''' <summary>
    ''' Reads the 16-bit frame rate as two byte reads, MSB first and then LSB, and returns True only
    ''' when both are acknowledged. If the LSB read fails, frameRate keeps the shifted MSB while the
    ''' function returns False, so callers must check the result. Example: MSB 0x01 and LSB 0x2C
    ''' give 0x0100 + 0x2C = 0x012C, which is 300.
    ''' </summary>
    Public Function GetFrameRateFX3(ByRef frameRate As UShort) As Boolean
        Dim FX3RegisterValue As Byte
        Dim ErrorCode As ErrorCode

        Try
            ' Reset first so that a failure on the MSB read leaves 0 rather than the caller's old
            ' value.
            frameRate = 0
            ErrorCode = GetFX3Register(FX3Register.REG_FRAME_RATE_MSB, FX3RegisterValue)
            If ErrorCode = ErrorCode.HID_ACK Then
                ' The byte is widened to UShort before shifting because a shift on a Byte masks
                ' the count to 3 bits, so << 8 would shift by 0. Widened, 0xFF << 8 gives 0xFF00.
                frameRate = CUShort(FX3RegisterValue) << 8
            Else
                Return False
            End If
            ErrorCode = GetFX3Register(FX3Register.REG_FRAME_RATE_LSB, FX3RegisterValue)
            If ErrorCode = ErrorCode.HID_ACK Then
                ' This addition cannot overflow, since the largest possible result is 0xFF00 +
                ' 0xFF = 0xFFFF.
                frameRate = frameRate + FX3RegisterValue
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' Any exception is reported only as False, so the caller gets no detail about what
            ' went wrong.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Performs the same two-step MSB/LSB read as GetFrameRateFX3, but addresses registers 0x12 and
    ''' 0x13 by number instead of through FX3Register.
    ''' </summary>
    Public Function GetFrameRateFX32(ByRef frameRate As UShort) As Boolean
        Dim FX3RegisterValue As Byte
        Dim ErrorCode As ErrorCode

        Try
            frameRate = 0
            ErrorCode = GetFX3Register(&H12, FX3RegisterValue)
            If ErrorCode = ErrorCode.HID_ACK Then
                frameRate = CUShort(FX3RegisterValue) << 8
            Else
                Return False
            End If
            ErrorCode = GetFX3Register(&H13, FX3RegisterValue)
            If ErrorCode = ErrorCode.HID_ACK Then
                frameRate = frameRate + FX3RegisterValue
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes one FX3 register from the two text boxes. Both the address and the value must pass
    ''' the hex byte check before anything is sent, so bad input never produces a write.
    ''' </summary>
    Private Sub btnSetFX3Register_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetFX3Register.Click
        Try
            Dim myByteString As String = ""
            Dim myByteString1 As String = ""
            Dim myDouble As Double = 0.0
            Dim myFX3Register As Byte = 0
            Dim myFX3Value As Byte = 0
            Dim myErrorcode As ErrorCode

            'verify FX3 register address
            If Not ValidateHexStringisByte(txtFX3Register.Text, myByteString) Then
                MsgBox("Error The register must be a valid hexadecimal string from 0x00 to 0xFF")
                Exit Sub
            End If
            ' The validated text is prefixed with &H so that CByte parses it as hexadecimal; for
            ' example, 1A becomes 26.
            myFX3Register = CByte("&H" + myByteString)

            'verify FX3 register value to write
            If Not ValidateHexStringisByte(txtFX3RegisterValue.Text, myByteString1) Then
                MsgBox("Error The register must be a valid hexadecimal string from 0x00 to 0xFF")
                Exit Sub
            End If
            myFX3Value = CByte("&H" + myByteString1)

            'write the fx3 register
            myErrorcode = SetFX3Register(myFX3Register, myFX3Value)
            ' The empty Then branch makes a successful write silent; only non-ACK codes produce a
            ' message.
            If myErrorcode = ErrorCode.HID_ACK Then
            Else
                MessageBoxHIDErrorCode(myErrorcode, RequestType.Write)
            End If
        Catch ex As Exception
            ' Any exception is shown as its full text and the handler ends, without propagating to
            ' the form.
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the value box first, so a rejected address or failed read leaves it empty instead of
    ''' showing the previous register's value.
    ''' </summary>
    Private Sub btnGetFX3Register_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetFX3Register.Click
        Try
            txtFX3RegisterValue.Text = ""
            Dim myByteString As String = ""
            Dim myFX3Register As Byte = 0
            Dim myFX3Value As Byte = 0
            Dim myErrorcode As ErrorCode

            'verify FX3 register address
            If Not ValidateHexStringisByte(txtFX3Register.Text, myByteString) Then
                MsgBox("Error The register must be a valid hexadecimal string from 0x00 to 0xFF")
                Exit Sub
            End If
            myFX3Register = CByte("&H" + myByteString)
            'read the FX3 register
            myErrorcode = GetFX3Register(myFX3Register, myFX3Value)
            If myErrorcode = ErrorCode.HID_ACK Then
                ' X2 pads the value to two upper-case hex digits; for example, 10 is shown as 0A.
                txtFX3RegisterValue.Text = String.Format("{0:X2}", myFX3Value)
            Else
                MessageBoxHIDErrorCode(myErrorcode, RequestType.Read)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

#End Region

#Region "SPI FX3 Image access (USING HID)"
    ''' <summary>
    ''' Erases the FX3 SPI region and then programs it from a chosen .img file. The dialog opens on
    ''' the path stored in My.Settings.FX3FirmwareEEPROM.
    ''' </summary>
    Private Sub btnSPIFlashProgram_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSPIFlashProgram.Click
        EnableControl(False)
        pgsSPIFlashUpdate.Value = 0
        pgsSPIFlashUpdate.Visible = True
        ' EnableLog is switched off for the whole operation and set back to True in Finally, not
        ' to whatever value it had before.
        EnableLog = False
        ' The debug-console flag and MyHid's own logging are saved here and switched off during
        ' the transfer, then restored to these saved values in Finally. bhidLogEnabled stays False
        ' when MyHid is Nothing.
        Dim bEnableDebugConsoleWrite As Boolean = EnableDebugConsoleWrite
        Dim bhidLogEnabled As Boolean = False
        Try
            Dim myOpenFileDialog As New OpenFileDialog
            myOpenFileDialog.Title = "Select FX3 image file to program"
            myOpenFileDialog.Filter = "(*.img)|*.img"
            myOpenFileDialog.FileName = My.Settings.FX3FirmwareEEPROM
            If Not IsNothing(MyHid) Then
                bhidLogEnabled = MyHid.EnableLog
                MyHid.EnableLog = False
            End If
            EnableDebugConsoleWrite = False
            If myOpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The path is saved only after the user confirms, so cancelling keeps the previous
                ' path.
                My.Settings.FX3FirmwareEEPROM = myOpenFileDialog.FileName
                My.Settings.Save()
                lblFX3EEPROMProg.Text = "Erasing..."
                Dim myTick As ULong

                ' Programming proceeds only after a successful erase. Exit Sub inside Try still
                ' runs the Finally block, so controls, logging and the progress bar are restored
                ' on this early return too.
                If Not SPILocationErase(GetDeviceSPILocation(SPILocationDesc.FX3), pgsSPIFlashUpdate) Then
                    'message is already generated by SPILocationErase
                    Exit Sub
                End If
                lblFX3EEPROMProg.Text = "Programming..."
                ' The tick count is sampled before programming, and the difference divided by 1000
                ' is shown as seconds; for example, a difference of 4500 displays 4.5.
                myTick = Time.GetTickCount()
                If SPILocationProgramFromFile(CommandBuilder.FX3FirmwareInM25P80, pgsSPIFlashUpdate, myOpenFileDialog.FileName) Then
                    MsgBox(String.Format("FX3 bitstream Programmed in {0} seconds!", (Time.GetTickCount - myTick) / 1000))
                End If
            Else
                ' Cancelling the dialog returns without touching the device, and Finally still
                ' resets the UI.
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            lblFX3EEPROMProg.Text = ""
            EnableLog = True
            If Not IsNothing(MyHid) Then
                MyHid.EnableLog = bhidLogEnabled
            End If
            EnableDebugConsoleWrite = bEnableDebugConsoleWrite
            pgsSPIFlashUpdate.Visible = False
            EnableControl(True)
        End Try
    End Sub

    ''' <summary>
    ''' Compares the FX3 SPI region with a chosen .img file. Unlike the program handler, it leaves
    ''' MyHid logging and the debug-console flag alone and does not remember the chosen path.
    ''' </summary>
    Private Sub btnSPIFlashVerify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSPIFlashVerify.Click
        EnableControl(False)
        pgsSPIFlashUpdate.Value = 0
        pgsSPIFlashUpdate.Visible = True
        EnableLog = False
        Try
            Dim myOpenFileDialog As New OpenFileDialog
            myOpenFileDialog.Title = "Select FX3 image file to program"
            myOpenFileDialog.Filter = "(*.img)|*.img"
            If myOpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                lblFX3EEPROMProg.Text = "Checking..."
                If SPILocationVerifyFromFile(GetDeviceSPILocation(SPILocationDesc.FX3), pgsSPIFlashUpdate, myOpenFileDialog.FileName) Then
                    MsgBox("FX3 firmware Verified!")
                End If
            Else
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            lblFX3EEPROMProg.Text = ""
            EnableLog = True
            pgsSPIFlashUpdate.Visible = False
            EnableControl(True)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the FX3 SPI region into the file chosen in a save dialog. Only a True result from
    ''' SPILocationSaveAs is reported here; False shows nothing in this handler.
    ''' </summary>
    Private Sub btnSPIFlashDump_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSPIFlashDump.Click
        EnableControl(False)
        pgsSPIFlashUpdate.Value = 0
        pgsSPIFlashUpdate.Visible = True
        EnableLog = False
        Try
            Dim mySaveFileDialog As New SaveFileDialog
            mySaveFileDialog.Title = "Select FX3 image file name"
            mySaveFileDialog.Filter = "(*.img)|*.img"
            If mySaveFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                lblFX3EEPROMProg.Text = "Reading..."
                If SPILocationSaveAs(GetDeviceSPILocation(SPILocationDesc.FX3), pgsSPIFlashUpdate, mySaveFileDialog.FileName) Then
                    MsgBox("FX3 firmware read from EEPROM!")
                End If
            Else
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            lblFX3EEPROMProg.Text = ""
            EnableLog = True
            pgsSPIFlashUpdate.Visible = False
            EnableControl(True)
        End Try
    End Sub

    ''' <summary>
    ''' Erases the FX3 SPI region straight away, with no file dialog or confirmation, and shows the
    ''' progress bar while the erase runs.
    ''' </summary>
    Private Sub btnSPIErase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSPIErase.Click
        EnableControl(False)
        pgsSPIFlashUpdate.Value = 0
        pgsSPIFlashUpdate.Visible = True
        EnableLog = False
        Try

            lblFX3EEPROMProg.Text = "Erasing..."
            If SPILocationErase(GetDeviceSPILocation(SPILocationDesc.FX3), pgsSPIFlashUpdate) Then
                MsgBox("FX3 Firmware Erased from EEPROM!")
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            lblFX3EEPROMProg.Text = ""
            EnableLog = True
            pgsSPIFlashUpdate.Visible = False
            EnableControl(True)
        End Try
    End Sub

#End Region

#Region "FPGA Register access using HID"
    ''' <summary>
    ''' Reads one FPGA register. The first byte passed to GetFPGARegister starts at 0x01 and has
    ''' 0x02 OR-ed in when rbtnStatus is checked, giving 0x03.
    ''' </summary>
    Private Sub btnGetFPGA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetFPGA.Click
        Try
            txtFPGAValue.Text = ""
            Dim myByteString As String = ""
            Dim myFPGARegister As Byte
            Dim myFPGAValue As Byte
            Dim myErrorcode As ErrorCode
            Dim CAMERAID As Byte

            CAMERAID = &H1
            myFPGARegister = &H0
            myFPGAValue = &H0

            'verify FPGA register address
            If Not ValidateHexStringisByte(txtFPGARegister.Text, myByteString) Then
                MsgBox("Error The FPGA register must be a valid hexadecimal string from 0x00 to 0xFF")
                Exit Sub
            End If
            myFPGARegister = CByte("&H" + myByteString)
            If rbtnStatus.Checked Then
                CAMERAID = CAMERAID Or &H2
            End If
            myErrorcode = GetFPGARegister(CAMERAID, myFPGARegister, myFPGAValue)
            If myErrorcode = ErrorCode.HID_ACK Then
                txtFPGAValue.Text = String.Format("{0:X2}", myFPGAValue)
            Else
                ' RequestType.Unspecified is passed for FPGA read errors and for write errors
                ' alike.
                MessageBoxHIDErrorCode(myErrorcode, RequestType.Unspecified)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one FPGA register. Here the first byte starts at 0x00, so it is 0x02 with rbtnStatus
    ''' checked and 0x00 otherwise, whereas the read handler sends 0x01 or 0x03.
    ''' </summary>
    Private Sub btnSetFPGA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetFPGA.Click
        Try
            Dim ByteString As String = ""
            Dim FPGARegister As Byte = 0
            Dim FPGAValue As Byte = 0
            Dim CAMERAID As Byte = 0
            Dim ErrorCode As ErrorCode

            'verify FPGA register address
            If Not ValidateHexStringisByte(txtFPGARegister.Text, ByteString) Then
                MsgBox("Error The FPGA register must be a valid hexadecimal string from 0x00 to 0xFF")
                Exit Sub
            End If
            FPGARegister = CByte("&H" + ByteString)

            'verify FPGA new FPGA register value
            If Not ValidateHexStringisByte(txtFPGAValue.Text, ByteString) Then
                MsgBox("Error the new FPGA register value must be a valid hexadecimal string from 0x00 to 0xFF")
                Exit Sub
            End If
            FPGAValue = CByte("&H" + ByteString)

            If rbtnStatus.Checked Then
                CAMERAID = CAMERAID Or &H2
            End If

            'write FPGA register
            ErrorCode = SetFPGARegister(CAMERAID, FPGARegister, FPGAValue)

            If ErrorCode = ErrorCode.HID_ACK Then
            Else
                MessageBoxHIDErrorCode(ErrorCode, RequestType.Unspecified)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

#End Region

#Region "SPI FPGA Image access (USING HID)"

    ''' <summary>
    ''' Programs the FPGA SPI region: stop the FPGA download, erase, then write the chosen .bin or
    ''' .bit file. cbxAddressOffset selects the FPGA2 location instead of FPGA. Erase and program
    ''' each read the checkbox, so both steps target the same location only while it stays
    ''' unchanged.
    ''' </summary>
    Private Sub btnSPIFPGAProgram_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSPIFPGAProgram.Click
        EnableControl(False)
        pgsSPIFPGAUpdate.Value = 0
        pgsSPIFPGAUpdate.Visible = True
        EnableLog = False
        Try
            Dim myOpenFileDialog As New OpenFileDialog
            myOpenFileDialog.Title = "Select FPGA bitstream file to program"
            myOpenFileDialog.Filter = "(*.bin)|*.bin|(*.bit)|*.bit"
            If myOpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                'first stop FPGA downloading and boot normally
                Dim ecode As ErrorCode = StopFPGADownload()
                If ecode = ErrorCode.HID_ACK Then
                Else
                    'finish programming and erasing
                    MessageBoxHIDErrorCode(ecode, RequestType.Read)
                    Exit Sub
                End If
                lblFPGAUpdateProg.Text = "Erasing..."
                If (cbxAddressOffset.Checked) Then
                    If Not SPILocationErase(GetDeviceSPILocation(SPILocationDesc.FPGA2), pgsSPIFPGAUpdate) Then
                        'message is already generated by SPILocationErase
                        Exit Sub
                    End If
                Else
                    If Not SPILocationErase(GetDeviceSPILocation(SPILocationDesc.FPGA), pgsSPIFPGAUpdate) Then
                        'message is already generated by SPILocationErase
                        Exit Sub
                    End If
                End If
                lblFPGAUpdateProg.Text = "Programming..."
                Dim myTick As ULong
                ' Timing starts after the erase, so the reported seconds cover programming only.
                myTick = Time.GetTickCount()
                If (cbxAddressOffset.Checked) Then
                    If SPILocationProgramFromFile(GetDeviceSPILocation(SPILocationDesc.FPGA2), pgsSPIFPGAUpdate, myOpenFileDialog.FileName) Then
                        MsgBox(String.Format("FPGA bitstream Programmed in {0} seconds!", (Time.GetTickCount - myTick) / 1000))
                    End If
                Else
                    If SPILocationProgramFromFile(GetDeviceSPILocation(SPILocationDesc.FPGA), pgsSPIFPGAUpdate, myOpenFileDialog.FileName) Then
                        MsgBox(String.Format("FPGA bitstream Programmed in {0} seconds!", (Time.GetTickCount - myTick) / 1000))
                    End If
                End If

            Else
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            lblFPGAUpdateProg.Text = ""
            EnableLog = True
            pgsSPIFPGAUpdate.Visible = False
            EnableControl(True)
        End Try
    End Sub

    ''' <summary>
    ''' Stops the FPGA download and then erases the selected FPGA region, FPGA2 when
    ''' cbxAddressOffset is checked. No file is involved.
    ''' </summary>
    Private Sub btnSPIFPGAEDIDErase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSPIFPGAEDIDErase.Click
        EnableControl(False)
        pgsSPIFPGAUpdate.Value = 0
        pgsSPIFPGAUpdate.Visible = True
        EnableLog = False
        Try
            'first stop FPGA downloading and boot normally
            Dim ecode As ErrorCode = StopFPGADownload()
            If ecode = ErrorCode.HID_ACK Then
            Else
                'finish programming and erasing
                MessageBoxHIDErrorCode(ecode, RequestType.Read)
                Exit Sub
            End If

            lblFPGAUpdateProg.Text = "Erasing..."
            If (cbxAddressOffset.Checked) Then
                If SPILocationErase(GetDeviceSPILocation(SPILocationDesc.FPGA2), pgsSPIFPGAUpdate) Then
                    MsgBox("FPGA bitstream Erased!")
                End If
            Else
                If SPILocationErase(GetDeviceSPILocation(SPILocationDesc.FPGA), pgsSPIFPGAUpdate) Then
                    MsgBox("FPGA bitstream Erased!")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            lblFPGAUpdateProg.Text = ""
            EnableLog = True
            pgsSPIFPGAUpdate.Visible = False
            EnableControl(True)
        End Try
    End Sub


    ''' <summary>
    ''' Verifies the selected FPGA region against a chosen file and reports the time taken. The
    ''' dialog opens before StopFPGADownload, so cancelling sends nothing to the device.
    ''' </summary>
    Private Sub btnSPIFPGAVerify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSPIFPGAVerify.Click
        EnableControl(False)
        pgsSPIFPGAUpdate.Value = 0
        pgsSPIFPGAUpdate.Visible = True
        EnableLog = False
        Try
            Dim myOpenFileDialog As New OpenFileDialog
            myOpenFileDialog.Title = "Select FPGA bitstream file to verify"
            myOpenFileDialog.Filter = "(*.bin)|*.bin|(*.bit)|*.bit"
            If myOpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                'first stop FPGA downloading and boot normally
                Dim ecode As ErrorCode = StopFPGADownload()
                If ecode = ErrorCode.HID_ACK Then
                Else
                    'finish programming and erasing
                    MessageBoxHIDErrorCode(ecode, RequestType.Read)
                    Exit Sub
                End If
                lblFPGAUpdateProg.Text = "Checking..."
                Dim myTick As ULong
                myTick = Time.GetTickCount()
                If (cbxAddressOffset.Checked) Then
                    If SPILocationVerifyFromFile(GetDeviceSPILocation(SPILocationDesc.FPGA2), pgsSPIFPGAUpdate, myOpenFileDialog.FileName) Then
                        MsgBox(String.Format("FPGA bitstream Verified in {0} seconds!", (Time.GetTickCount - myTick) / 1000))
                    End If
                Else
                    If SPILocationVerifyFromFile(GetDeviceSPILocation(SPILocationDesc.FPGA), pgsSPIFPGAUpdate, myOpenFileDialog.FileName) Then
                        MsgBox(String.Format("FPGA bitstream Verified in {0} seconds!", (Time.GetTickCount - myTick) / 1000))
                    End If
                End If
            Else
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            lblFPGAUpdateProg.Text = ""
            EnableLog = True
            pgsSPIFPGAUpdate.Visible = False
            EnableControl(True)
        End Try
    End Sub

    ''' <summary>
    ''' Stops the FPGA download and then dumps the selected FPGA region to the chosen file, with
    ''' cbxAddressOffset choosing FPGA2 or FPGA as elsewhere.
    ''' </summary>
    Private Sub btnSPIFPGADump_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSPIFPGADump.Click
        EnableControl(False)
        pgsSPIFPGAUpdate.Value = 0
        pgsSPIFPGAUpdate.Visible = True
        EnableLog = False
        Try
            Dim mySaveFileDialog As New SaveFileDialog
            mySaveFileDialog.Title = "Select FPGA binary bitstream file to save data to"
            mySaveFileDialog.Filter = "(*.bin)|*.bin|(*.bit)|*.bit"
            If mySaveFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

                'first stop FPGA downloading and boot normally
                Dim ecode As ErrorCode = StopFPGADownload()
                If ecode = ErrorCode.HID_ACK Then
                Else
                    'finish programming and erasing
                    MessageBoxHIDErrorCode(ecode, RequestType.Read)
                    Exit Sub
                End If
                lblFPGAUpdateProg.Text = "Reading..."
                If (cbxAddressOffset.Checked) Then
                    If SPILocationSaveAs(GetDeviceSPILocation(SPILocationDesc.FPGA2), pgsSPIFPGAUpdate, mySaveFileDialog.FileName) Then
                        MsgBox("FPGA bitstream Read!")
                    End If
                Else
                    If SPILocationSaveAs(GetDeviceSPILocation(SPILocationDesc.FPGA), pgsSPIFPGAUpdate, mySaveFileDialog.FileName) Then
                        MsgBox("FPGA bitstream Read!")
                    End If
                End If
            Else
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            lblFPGAUpdateProg.Text = ""
            EnableLog = True
            pgsSPIFPGAUpdate.Visible = False
            EnableControl(True)
        End Try
    End Sub

#End Region

#Region "Camera/Video control"
    ''' <summary>
    ''' Sets play, refresh and the three combo boxes to the given state, but always disables btnStop
    ''' whatever Enable is.
    ''' </summary>
    Public Sub EnableVideoButton(ByVal Enable As Boolean)
        enableButton(btnPlay, Enable)
        enableButton(btnRefresh, Enable)
        enableButton(btnStop, False)
        enableComboBox(cbxDevice, Enable)
        enableComboBox(cbxCaps, Enable)
        enableComboBox(cbxFrameRate, Enable)
    End Sub

#End Region

    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
        Catch ex As Exception

        End Try


    End Sub


End Class
