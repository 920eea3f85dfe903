' Event handlers for the main form that move data between text boxes and a USB device through
' helper calls returning HIDCommand.ErrorCode, where only HID_ACK counts as success. The handlers
' read and write FPGA, I2C, SPI flash and FX3 registers, drive a second video preview through
' graph2 and form2, assemble a flash image file on disk, and poll a UART into the log. Multi-step
' writes are chained on the previous result, so the first non-ACK result skips every later step
' and is reported once. Handlers that touch I2C stop Timer2 while they work and restart it in a
' Finally block.
Option Strict Off
Option Explicit On
Imports System.IO
Imports USB3Debugger.GENIE1080P.CommandCode
Imports USB3Debugger.GENIE1080P.DeviceGenie
Imports USB3Debugger.GENIE1080P.DSVideoGraph
Imports VBLibraries.Utils
Partial Friend Class FrmMain
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reads FPGA registers 0x00 to 0xFF one by one, shows each acknowledged value in txtFPGAValue
    ''' (the last ACK wins), and writes the whole table to myarray.txt in the startup folder. The
    ''' register typed in txtFPGARegister is validated and converted, but the loop uses its own
    ''' counter as the register.
    ''' </summary>
    Private Sub btnDumpFpgaRegisters_Click(sender As Object, e As EventArgs) Handles btnDumpFpgaRegisters.Click

        Dim hexChecked As String
        txtFPGAValue.Text = ""
        hexChecked = ""
        Dim Register As Byte = 0
        Dim selectedMapAddress As Byte = 0
        Dim FPGAData As Byte = 0
        Const byte0 As Byte = &H0
        Const byte1 As Byte = &H1
        Const byte2 As Byte = &H2
        Const byte3 As Byte = &H3
        Const byte4 As Byte = &H4
        ' Bit 0 is always set; choosing rbtnStatus also sets bit 1, so the selector sent is &H01
        ' normally and &H03 for status reads.
        Dim selectedByte As Byte = &H1
        Dim result As HIDCommand.ErrorCode
        ' The array has 257 elements, indices 0 to 256, and the loops below fill indices 0 to 255.
        Dim TexttoSave(256) As String

        If Not ValidateHexStringisByte(txtFPGARegister.Text, hexChecked) Then
            MsgBox("Error The register must be a valid hexadecimal string from 0x00 to 0xFF")
            Exit Sub
        End If
        Register = CByte("&H" & hexChecked)

        If rbtnStatus.Checked Then
            selectedByte = selectedByte Or byte2
        End If

        For i As Integer = 0 To 255
            result = GetFPGARegister(selectedByte, CByte(i), FPGAData)
            ' With Option Strict Off, the byte is stored as its decimal text, so 0xA5 is stored as
            ' "165". The value is stored even when the read fails, in which case FPGAData still
            ' holds the last value set.
            TexttoSave(i) = FPGAData
            If result = HIDCommand.ErrorCode.HID_ACK Then
                txtFPGAValue.Text = String.Format("{0:X2}", FPGAData)
            Else
                MessageBoxHIDErrorCode(result, RequestType.Unspecified)
            End If
        Next i

        For i As Integer = 0 To 255

            ' The decimal text is parsed back with CByte and reformatted as hex; register 5
            ' holding 165 becomes "05 : A5".
            TexttoSave(i) = String.Format("{0:X2} : {1:X2}", i, CByte(TexttoSave(i)))
        Next

        Dim path As String = Application.StartupPath() & "\myarray.txt"
        ' WriteAllLines creates the file or overwrites an existing one.
        System.IO.File.WriteAllLines(path, TexttoSave)
    End Sub

    ''' <summary>
    ''' Reads one register from the I2C map chosen in the GUI and shows it as two hex digits.
    ''' </summary>
    Private Sub btnHDMIRxGetRegister2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHDMIRxGetRegister2.Click
        ' Timer2 is stopped so its own work does not run during this transfer. The Finally block
        ' restarts it on every path, including the Exit Sub after a failed validation, because
        ' Exit Sub inside Try still runs Finally.
        Timer2.Enabled = False
        Try
            Dim hexChecked As String
            Dim Register As Byte
            Dim selectedMapAddress As Byte
            Dim RegisterValue As Byte

            txtHDMIRxValue2.Text = ""
            hexChecked = ""
            Register = 0
            selectedMapAddress = 0
            RegisterValue = 0

            If Not ValidateHexStringisByte(txtHDMIRxRegister2.Text, hexChecked) Then
                MsgBox("Error The register must be a valid hexadecimal string from 0x00 to 0xFF")
                Exit Sub
            End If
            Register = CByte("&H" & hexChecked)

            ' The map address comes from the GUI selection; the register number comes from the
            ' text box.
            selectedMapAddress = GetGUISelectedHMDIRxMapAddress2()

            Dim result As HIDCommand.ErrorCode = GetFX3I2CRegister(selectedMapAddress, Register, RegisterValue)
            If result = HIDCommand.ErrorCode.HID_ACK Then
                txtHDMIRxValue2.Text = String.Format("{0:X2}", RegisterValue)
            Else
                MessageBoxHIDErrorCode(result, RequestType.Unspecified)
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            Timer2.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Writes one byte to a register in the selected I2C map. Both the register and the value must
    ''' pass the byte hex check before anything is sent.
    ''' </summary>
    Private Sub btnHDMIRxSetRegister2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHDMIRxSetRegister2.Click
        Timer2.Enabled = False
        Try
            Dim hexChecked As String
            Dim Register As Byte
            Dim selectedMapAddress As Byte
            Dim RegisterValue As Byte

            hexChecked = ""
            Register = 0
            selectedMapAddress = 0
            RegisterValue = 0

            If Not ValidateHexStringisByte(txtHDMIRxRegister2.Text, hexChecked) Then
                MsgBox("Error The register must be a valid hexadecimal string from 0x00 to 0xFF")
                Exit Sub
            End If
            Register = CByte("&H" & hexChecked)

            ' hexChecked is reused here; it now holds the cleaned value text in place of the
            ' register text.
            If Not ValidateHexStringisByte(txtHDMIRxValue2.Text, hexChecked) Then
                MsgBox("Error The registe valuer must be a valid hexadecimal string from 0x00 to 0xFF")
                Exit Sub
            End If
            RegisterValue = CByte("&H" & hexChecked)
            selectedMapAddress = GetGUISelectedHMDIRxMapAddress2()
            Dim result As HIDCommand.ErrorCode
            result = SetFX3I2CRegister(selectedMapAddress, Register, RegisterValue)
            ' An acknowledged write changes nothing on screen; only failures are reported.
            If result = HIDCommand.ErrorCode.HID_ACK Then
            Else
                MessageBoxHIDErrorCode(result, RequestType.Unspecified)
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            Timer2.Enabled = True
        End Try
    End Sub


    ''' <summary>
    ''' Starts the second preview, then sizes it. In an external window the size is the stream
    ''' resolution clamped to the primary screen; a 3840x2160 stream on a 1920x1080 screen gets
    ''' 1920x1080. Without the external window, ResizeVideo handles the layout.
    ''' </summary>
    Private Sub btnPlay2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlay2.Click

        PlayVideo2()
        'Resize Video if not on Fulls Size mode
        If cbxExternalWindow2.Checked AndAlso form2 IsNot Nothing Then
            Dim videoResolution As VideoFormat
            If graph2 IsNot Nothing Then
                ' If graph2 is missing or cannot report a resolution, the window keeps its current
                ' size but is still selected.
                If graph2.GetVideoResolution(videoResolution) Then
                    Dim width As Long = videoResolution.Width
                    Dim height As Long = videoResolution.Height
                    If Screen.PrimaryScreen.Bounds.Width < width Then
                        width = Screen.PrimaryScreen.Bounds.Width
                    End If
                    If Screen.PrimaryScreen.Bounds.Height < height Then
                        height = Screen.PrimaryScreen.Bounds.Height
                    End If
                    form2.SetVideoSize(width, height)
                End If
            End If
            form2.Select()
        End If

        If Not cbxExternalWindow2.Checked Then
            ResizeVideo()
        End If
    End Sub

    ''' <summary>
    ''' Changing the device tears down the current graph before the capability and menu lists are
    ''' rebuilt for the new device name. updatecap2 and updatemenu2 run after BreakGraph2.
    ''' </summary>
    Private Sub cbxDevice2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxDevice2.SelectedValueChanged
        SelectedVideoFilterName2 = cbxDevice2.Text
        BreakGraph2()
        updatecap2()
        updatemenu2()
    End Sub

    ''' <summary>
    ''' Finds the capability whose caption equals the text in cbxCaps2, using the same format that
    ''' builds the list, for example "X 1920x1080 (5Hz-60Hz)". That entry becomes
    ''' graph2.SelectedCap.
    ''' </summary>
    Private Sub cbxFrameRate2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxFrameRate2.SelectedValueChanged
        If graph2 IsNot Nothing AndAlso graph2.VideoCapabilities IsNot Nothing Then
            Dim selText As String = cbxCaps2.Text
            Dim caps As VideoCapabilitiesDef() = graph2.VideoCapabilities
            Dim i As Integer
            'Find current selection in capabilities list.
            For i = 0 To caps.Length - 1
                Dim vc As VideoCapabilitiesDef = caps(i)
                If selText = String.Format("{0} {1}x{2} ({3}Hz-{4}Hz)", vc.subTypeName, vc.Width, vc.Height, vc.MinFrameRate, vc.MaxFrameRate) Then
                    graph2.SelectedCap = vc
                    ' The typed rate is applied only if it is not empty and isNumber accepts it
                    ' against that capability's minimum and maximum rates; otherwise the
                    ' capability keeps its own average rate.
                    If cbxFrameRate2.Text <> "" AndAlso isNumber(cbxFrameRate2.Text, vc.MinFrameRate, vc.MaxFrameRate) Then
                        graph2.SelectedCap.AvgFrameRate = CSng(cbxFrameRate2.Text)
                    End If
                    ' The search stops at the first caption match; if nothing matches, SelectedCap
                    ' is left as it was.
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub btnStop2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop2.Click
        StopVideoCapture2()
    End Sub

    ''' <summary>
    ''' Refreshes the frame-rate choices from the capability now selected in cbxCaps2.
    ''' </summary>
    Private Sub cbxCaps2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxCaps2.SelectedIndexChanged

        Dim VF As USB3Debugger.GENIE1080P.DSVideoGraph.VideoCapabilitiesDef
        VF = getselectedformat2()
        UpdateFrameRateSelection2(VF)

    End Sub

    ''' <summary>
    ''' Builds a 1 MiB SPI flash image from three files. The whole file is first filled with 0xFF.
    ''' The FX3 firmware is written at offset 0. The FPGA bitstream goes at its region, behind a
    ''' 56-byte header. The EDID goes at its own region start. Controls are disabled for the whole
    ''' run and re-enabled in Finally, also on every Exit Sub.
    ''' </summary>
    Private Sub BuildIMG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuildIMG.Click

        EnableControl(False)
        Try
            If Not My.Computer.FileSystem.FileExists(txtFX3Firmware.Text) Then
                MsgBox("FX3 file does not exist!")
                Exit Sub
            End If

            Dim fi As New IO.FileInfo(txtFX3Firmware.Text)
            Dim isize As Long = fi.Length
            ' The firmware alone must fit in 1,048,576 bytes. This first check uses the file
            ' length, before the region limit from GetDeviceSPILocation is applied below.
            If isize > 1048576 Then
                MsgBox("The image file is too big to fit in SPI EEPROM!")
                Exit Sub
            End If

            If Not My.Computer.FileSystem.FileExists(txtFPGABitstream.Text) Then
                MsgBox("FPGA file does not exist!")
                Exit Sub
            End If

            If Not My.Computer.FileSystem.FileExists(txtEDIDBin.Text) Then
                MsgBox("EDID file does not exist!")
                Exit Sub
            End If

            Dim saveBinFileDlg As New SaveFileDialog()
            saveBinFileDlg.Title = "Select FPGA binary bitstream file to save data to"
            saveBinFileDlg.Filter = "(*.img)|*.img"

            If saveBinFileDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The encoding passed here only affects string writes; the writer only writes
                ' single bytes in this method.
                Dim spiImageWriter As New BinaryWriter(File.Open(saveBinFileDlg.FileName, FileMode.Create), System.Text.Encoding.Default)
                Dim datasize As Integer = 1048576
                Dim BinData As Byte

                BinData = 0
                ' Every byte starts as 0xFF, so any address not covered by a file keeps that value
                ' in the image.
                BinData = &HFF
                For i As Long = 0 To datasize - 1
                    spiImageWriter.Write(BinData)
                Next

                Dim FX3ImageReader As New BinaryReader(File.Open(txtFX3Firmware.Text, FileMode.Open))
                Dim DeviceInfo As HIDCommand.SPIEPROMLocation
                Dim FPGAImageReader As BinaryReader
                Dim FPGAStartAddress As ULong
                Dim FPGAMetaData(55) As Byte
                Dim CheckSum As UInt64

                DeviceInfo = GetDeviceSPILocation(HIDCommand.SPILocationDesc.FX3)
                datasize = CType(FX3ImageReader.BaseStream.Length, Integer)
                ' Each file is checked against the Size of its region before any of its bytes are
                ' copied. On failure, the open reader and the image writer are closed and the
                ' handler returns, leaving a partly written image on disk.
                If datasize > DeviceInfo.Size Then
                    MsgBox("FX3 file too big!")
                    FX3ImageReader.Close()
                    spiImageWriter.Close()
                    Exit Sub
                End If
                ' The writer returns to offset 0 and overwrites the 0xFF filler in place, so the
                ' file stays 1 MiB long where the data fits inside it.
                spiImageWriter.Seek(0, SeekOrigin.Begin)
                For i As Long = 0 To datasize - 1
                    BinData = FX3ImageReader.ReadByte()
                    spiImageWriter.Write(BinData)
                Next
                FX3ImageReader.Close()
                FX3ImageReader = Nothing

                FPGAImageReader = New BinaryReader(File.Open(txtFPGABitstream.Text, FileMode.Open))
                DeviceInfo = GetDeviceSPILocation(HIDCommand.SPILocationDesc.FPGA)
                datasize = CType(FPGAImageReader.BaseStream.Length, Integer)
                If datasize > DeviceInfo.Size Then
                    MsgBox("FPGA file too big!")
                    FPGAImageReader.Close()
                    spiImageWriter.Close()
                    Exit Sub
                End If
                ' FirstAddressActive of the FPGA region marks where the header starts; the
                ' bitstream itself starts 256 bytes later.
                FPGAStartAddress = DeviceInfo.FirstAddressActive

                'write the FPGA bin file length and checksum next to the FX3 firmware to be read
                FPGAMetaData(0) = CType(datasize And &HFF, Byte)
                ' The length is stored little-endian in header bytes 0 to 3: a length of
                ' 0x0001A2B4 gives B4 A2 01 00.
                FPGAMetaData(1) = CType((datasize And &HFF00) >> 8, Byte)
                FPGAMetaData(2) = CType((datasize And &HFF0000) >> 16, Byte)
                FPGAMetaData(3) = CType((datasize And &HFF000000) >> 24, Byte)
                CheckSum = 0
                For i As Integer = 0 To 3
                    CheckSum = CheckSum + FPGAMetaData(i)
                Next
                ' The checksum byte is the two's complement of the byte sum, so all five header
                ' bytes add up to 0 mod 256. In the example, 0xB4+0xA2+0x01+0x00 = 343, 343 mod
                ' 256 = 87, and (256-87) mod 256 = 169 = 0xA9. The outer Mod turns a sum of 0 into
                ' 0 instead of 256.
                CheckSum = CType(CheckSum Mod 256, UInt64)
                CheckSum = CType((256 - CheckSum) Mod 256, UInt64)
                FPGAMetaData(4) = CType(CheckSum, Byte)

                spiImageWriter.Seek(FPGAStartAddress, SeekOrigin.Begin)
                ' All 56 header bytes are written; bytes 5 to 55 are never assigned, so they are
                ' written as 0.
                For i As Integer = 0 To 55
                    spiImageWriter.Write(FPGAMetaData(i))
                Next
                'jump to the FPGA location
                spiImageWriter.Seek(FPGAStartAddress + 256UL, SeekOrigin.Begin)

                For i As Long = 0 To datasize - 1
                    BinData = FPGAImageReader.ReadByte()
                    spiImageWriter.Write(BinData)
                Next
                FPGAImageReader.Close()
                FPGAImageReader = Nothing

                Dim EDIDImageReader As New BinaryReader(File.Open(txtEDIDBin.Text, FileMode.Open))
                DeviceInfo = GetDeviceSPILocation(HIDCommand.SPILocationDesc.EDID)
                datasize = CType(EDIDImageReader.BaseStream.Length, Integer)
                If datasize > DeviceInfo.Size Then
                    MsgBox("EDID file too big!")
                    EDIDImageReader.Close()
                    spiImageWriter.Close()
                    Exit Sub
                End If

                ' The FPGA address variable is reused for the EDID region start, and the EDID is
                ' copied there with no header.
                FPGAStartAddress = DeviceInfo.FirstAddressActive
                spiImageWriter.Seek(FPGAStartAddress, SeekOrigin.Begin)
                For i As Long = 0 To datasize - 1
                    BinData = EDIDImageReader.ReadByte()
                    spiImageWriter.Write(BinData)
                Next
                EDIDImageReader.Close()
                EDIDImageReader = Nothing

                spiImageWriter.Close()
                spiImageWriter = Nothing

            Else
                ' Cancelling the save dialog returns without creating a file; Finally still
                ' re-enables the controls.
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            EnableControl(True)
        End Try
    End Sub

    Private Sub Button4_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveConfig.Click
        Try

            Dim result As HIDCommand.ErrorCode
            ' Register 240 is written with 1 here and with 0 by btnEraseConfig. A non-ACK result
            ' and any exception are reported.
            result = SetFX3Register(HIDCommand.FX3Command.FX3_CMD_SAVE_CONFIG, 1)
            If result <> HIDCommand.ErrorCode.HID_ACK Then
                MessageBoxHIDErrorCode(result, RequestType.Write)
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub btnGetFlashValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetFlashValue.Click
        Dim result As HIDCommand.ErrorCode = HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
        ' The address text is always read as hex. Only Data(0) of the two-byte buffer is read and
        ' shown.
        Try
            Dim addr As ULong = CULng("&H" & txtFlashAddress.Text)
            Dim Data(1) As Byte
            result = ReadSPIEEPROM(addr, 1, Data)
            If result = HIDCommand.ErrorCode.HID_ACK Then
                txtFlashValue.Text = String.Format("{0:X2}", Data(0))
            Else
                MessageBoxHIDErrorCode(result, RequestType.Read)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one byte typed in hex to the flash address typed in hex. The whole two-element buffer
    ''' is passed, with Data(1) left at 0. Text that does not convert raises an exception that is
    ''' shown as a message.
    ''' </summary>
    Private Sub btnSetFlashValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetFlashValue.Click
        Dim result As HIDCommand.ErrorCode = HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
        Try
            Dim addr As ULong = CULng("&H" & txtFlashAddress.Text)
            Dim Data(1) As Byte
            Data(0) = CByte("&H" & txtFlashValue.Text)
            result = WriteSPIEEPROM(addr, Data)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes 0 to the same register that btnSaveConfig sets to 1. A non-ACK result is reported;
    ''' exceptions are caught and dropped with no message.
    ''' </summary>
    Private Sub btnEraseConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEraseConfig.Click
        Try

            Dim result As HIDCommand.ErrorCode
            result = SetFX3Register(HIDCommand.FX3Command.FX3_CMD_SAVE_CONFIG, 0)
            If result <> HIDCommand.ErrorCode.HID_ACK Then
                MessageBoxHIDErrorCode(result, RequestType.Write)
                Exit Sub
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnSingle1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSingle1.Click
        Try

            Dim result As HIDCommand.ErrorCode
            ' All layout buttons write register 239; each writes its own value from 0 to 8. A
            ' write that is not acknowledged is reported.
            result = SetFX3Register(HIDCommand.FX3Command.FX3_CMD_PIP_MODE, 0)
            If result <> HIDCommand.ErrorCode.HID_ACK Then
                MessageBoxHIDErrorCode(result, RequestType.Write)
                Exit Sub
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnSingle2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSingle2.Click
        Try

            Dim result As HIDCommand.ErrorCode
            result = SetFX3Register(HIDCommand.FX3Command.FX3_CMD_PIP_MODE, 1)
            If result <> HIDCommand.ErrorCode.HID_ACK Then
                MessageBoxHIDErrorCode(result, RequestType.Write)
                Exit Sub
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnSideBySide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSideBySide.Click
        Try

            Dim result As HIDCommand.ErrorCode
            result = SetFX3Register(HIDCommand.FX3Command.FX3_CMD_PIP_MODE, 2)
            If result <> HIDCommand.ErrorCode.HID_ACK Then
                MessageBoxHIDErrorCode(result, RequestType.Write)
                Exit Sub
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnBigAndSmall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBigAndSmall.Click
        Try

            Dim result As HIDCommand.ErrorCode
            result = SetFX3Register(HIDCommand.FX3Command.FX3_CMD_PIP_MODE, 3)
            If result <> HIDCommand.ErrorCode.HID_ACK Then
                MessageBoxHIDErrorCode(result, RequestType.Write)
                Exit Sub
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnPipTL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPipTL.Click
        Try

            Dim result As HIDCommand.ErrorCode
            result = SetFX3Register(HIDCommand.FX3Command.FX3_CMD_PIP_MODE, 4)
            If result <> HIDCommand.ErrorCode.HID_ACK Then
                MessageBoxHIDErrorCode(result, RequestType.Write)
                Exit Sub
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnPipTR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPipTR.Click
        Try

            Dim result As HIDCommand.ErrorCode
            result = SetFX3Register(HIDCommand.FX3Command.FX3_CMD_PIP_MODE, 5)
            If result <> HIDCommand.ErrorCode.HID_ACK Then
                MessageBoxHIDErrorCode(result, RequestType.Write)
                Exit Sub
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnPipBL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPipBL.Click
        Try

            Dim result As HIDCommand.ErrorCode
            result = SetFX3Register(HIDCommand.FX3Command.FX3_CMD_PIP_MODE, 6)
            If result <> HIDCommand.ErrorCode.HID_ACK Then
                MessageBoxHIDErrorCode(result, RequestType.Write)
                Exit Sub
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnPipBR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPipBR.Click
        Try

            Dim result As HIDCommand.ErrorCode
            result = SetFX3Register(HIDCommand.FX3Command.FX3_CMD_PIP_MODE, 7)
            If result <> HIDCommand.ErrorCode.HID_ACK Then
                MessageBoxHIDErrorCode(result, RequestType.Write)
                Exit Sub
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnPipCustom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPipCustom.Click
        Try

            Dim result As HIDCommand.ErrorCode
            result = SetFX3Register(HIDCommand.FX3Command.FX3_CMD_PIP_MODE, 8)
            If result <> HIDCommand.ErrorCode.HID_ACK Then
                MessageBoxHIDErrorCode(result, RequestType.Write)
                Exit Sub
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnSwap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSwap.Click
        Try

            Dim result As HIDCommand.ErrorCode
            ' The swap button writes register 238 and, like the layout buttons, reports a write
            ' that is not acknowledged.
            result = SetFX3Register(HIDCommand.FX3Command.FX3_CMD_PIP_SWAP, 2)
            If result <> HIDCommand.ErrorCode.HID_ACK Then
                MessageBoxHIDErrorCode(result, RequestType.Write)
                Exit Sub
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each of the four handlers in this group makes its checkbox exclusive: checking it clears the
    ''' other seven product boxes. Unchecking does nothing. Clearing a box raises its own
    ''' CheckedChanged, but these handlers act only when their box is checked, so no chain starts.
    ''' </summary>
    Private Sub cbxShare1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSHARE1.CheckedChanged
        If cbxSHARE1.Checked Then
            cbxVGA2USB3.Checked = False
            cbxDVIUSB.Checked = False
            cbx4K2USB3.Checked = False
            cbxSDI2USB3.Checked = False
            cbxSHARE2.Checked = False
            cbxSHARE2U.Checked = False
            cbxCAM300.Checked = False


        End If
    End Sub

    Private Sub cbxShare2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSHARE2.CheckedChanged
        If cbxSHARE2.Checked Then
            cbxVGA2USB3.Checked = False
            cbxDVIUSB.Checked = False
            cbx4K2USB3.Checked = False
            cbxSDI2USB3.Checked = False
            cbxSHARE1.Checked = False
            cbxSHARE2U.Checked = False
            cbxCAM300.Checked = False
        End If
    End Sub

    Private Sub cbxShare2U_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSHARE2U.CheckedChanged
        If cbxSHARE2U.Checked Then
            cbxVGA2USB3.Checked = False
            cbxDVIUSB.Checked = False
            cbx4K2USB3.Checked = False
            cbxSDI2USB3.Checked = False
            cbxSHARE1.Checked = False
            cbxSHARE2.Checked = False
            cbxCAM300.Checked = False
        End If
    End Sub

    Private Sub cbxCAM300_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxCAM300.CheckedChanged
        If cbxCAM300.Checked Then
            cbxVGA2USB3.Checked = False
            cbxDVIUSB.Checked = False
            cbx4K2USB3.Checked = False
            cbxSDI2USB3.Checked = False
            cbxSHARE1.Checked = False
            cbxSHARE2.Checked = False
            cbxSHARE2U.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Picks the .img file for the first product and saves the path to user settings at once, so it
    ''' is restored on the next start. The dialog opens on the path already in the text box.
    ''' </summary>
    Private Sub btnShare1BinBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShare1BinBrowse.Click
        Dim OpenBinFileDlg As New OpenFileDialog()
        OpenBinFileDlg.Title = "Select flash file to program"
        OpenBinFileDlg.Filter = "(*.img)|*.img"
        OpenBinFileDlg.FileName = txtShare1Bin.Text

        If OpenBinFileDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtShare1Bin.Text = OpenBinFileDlg.FileName
            My.Settings.EEPROMShare1Bin = txtShare1Bin.Text
            My.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' Same as the first product's browse handler, but for the second product's text box and
    ''' setting.
    ''' </summary>
    Private Sub btnShare2BinBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShare2BinBrowse.Click
        Dim OpenBinFileDlg As New OpenFileDialog()
        OpenBinFileDlg.Title = "Select flash file to program"
        OpenBinFileDlg.Filter = "(*.img)|*.img"
        OpenBinFileDlg.FileName = txtShare2Bin.Text

        If OpenBinFileDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtShare2Bin.Text = OpenBinFileDlg.FileName
            My.Settings.EEPROMShare2Bin = txtShare2Bin.Text
            My.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' Disables the controls and turns off logging while ProgramBLE runs. Controls are re-enabled
    ''' afterwards, but EnableLog is left False.
    ''' </summary>
    Private Sub btnProgramBLE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EnableControl(False)
        EnableLog = False
        ProgramBLE()
        EnableControl(True)
    End Sub

    ''' <summary>
    ''' Writes 1 to FX3 register 101, saves the configuration, waits 3000 ms and resets the FX3. The
    ''' 4K handler follows the same sequence with the value 2.
    ''' </summary>
    Private Sub btnCvrtHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCvrtHD.Click
        Try

            Dim result As HIDCommand.ErrorCode

            result = SetFX3Register(101, 1)
            ' This is the same write btnSaveConfig makes, sent after the register 101 value.
            ' A write that is not acknowledged is reported, and the device is then not reset.
            If result = HIDCommand.ErrorCode.HID_ACK Then result = SetFX3Register(HIDCommand.FX3Command.FX3_CMD_SAVE_CONFIG, 1)
            If result <> HIDCommand.ErrorCode.HID_ACK Then
                MessageBoxHIDErrorCode(result, RequestType.Write)
                Exit Sub
            End If
            ' The wait runs only after both writes are acknowledged, and it blocks this handler
            ' for the full three seconds before the reset.
            BaseUtility.Time.Wait(3000)
            ResetFX3()


        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as the HD conversion, writing 2 to register 101: save, wait 3000 ms, then
    ''' reset the FX3.
    ''' </summary>
    Private Sub btnCvrt4k_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCvrt4k.Click
        Try

            Dim result As HIDCommand.ErrorCode

            result = SetFX3Register(101, 2)
            If result = HIDCommand.ErrorCode.HID_ACK Then result = SetFX3Register(HIDCommand.FX3Command.FX3_CMD_SAVE_CONFIG, 1)
            If result <> HIDCommand.ErrorCode.HID_ACK Then
                MessageBoxHIDErrorCode(result, RequestType.Write)
                Exit Sub
            End If
            BaseUtility.Time.Wait(3000)
            ResetFX3()

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the PC's local time to I2C device 222 as packed BCD, one field per register: 0
    ''' seconds, 1 minutes, 2 hours, 4 day, 5 month, 6 year. Register 3 is not written. Each write
    ''' runs only if every earlier one was acknowledged, and the first failure is reported once at
    ''' the end.
    ''' </summary>
    Private Sub btnSetTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetTime.Click
        Try
            Dim result As HIDCommand.ErrorCode = HIDCommand.ErrorCode.HID_ACK
            Dim value As Byte = 0
            Dim Current_Time As Date
            Current_Time = System.DateTime.Now
            'seconds

            value = 0
            ' Only the seconds byte has bit 7 set on top of its BCD digits.
            value = value Or &H80
            ' The tens digit goes into the high nibble and the ones digit into the low nibble. For
            ' 47 seconds, Fix(4.7)=4 gives 0x40, and 47-40=7 gives 0x47; with bit 7 the byte sent
            ' is 0xC7.
            value = value Or CLng(Fix(Current_Time.Second / 10)) << 4
            value = value Or Math.Round(Current_Time.Second - Math.Truncate(Current_Time.Second / 10) * 10)
            If result = HIDCommand.ErrorCode.HID_ACK Then result = SetFX3I2CRegister(222, 0, value)
            'minutes
            value = 0
            value = value Or CLng(Fix(Current_Time.Minute / 10)) << 4
            ' For a value under 10, such as 5 minutes, the tens digit is 0 and the byte is 0x05.
            value = value Or Math.Round(Current_Time.Minute - Math.Truncate(Current_Time.Minute / 10) * 10)
            If result = HIDCommand.ErrorCode.HID_ACK Then result = SetFX3I2CRegister(222, 1, value)
            'hours
            value = 0
            value = value Or CLng(Fix(Current_Time.Hour / 10)) << 4
            value = value Or Math.Round(Current_Time.Hour - Math.Truncate(Current_Time.Hour / 10) * 10)
            If result = HIDCommand.ErrorCode.HID_ACK Then result = SetFX3I2CRegister(222, 2, value)
            'day 
            value = 0
            value = value Or CLng(Fix(Current_Time.Day / 10)) << 4
            value = value Or Math.Round(Current_Time.Day - Math.Truncate(Current_Time.Day / 10) * 10)
            If result = HIDCommand.ErrorCode.HID_ACK Then result = SetFX3I2CRegister(222, 4, value)
            'Months
            value = 0
            value = value Or CLng(Fix(Current_Time.Month / 10)) << 4
            value = value Or Math.Round(Current_Time.Month - Math.Truncate(Current_Time.Month / 10) * 10)
            If result = HIDCommand.ErrorCode.HID_ACK Then result = SetFX3I2CRegister(222, 5, value)
            'Year
            value = 0
            ' The year is sent as its offset from 2000 in two BCD digits; an offset of 37 becomes
            ' 0x37. Only offsets 0 to 99 fit in the two digits.
            value = value Or CLng(Fix((Current_Time.Year - 2000) / 10)) << 4
            value = value Or Math.Round(Current_Time.Year - 2000 - Math.Truncate((Current_Time.Year - 2000) / 10) * 10)
            If result = HIDCommand.ErrorCode.HID_ACK Then result = SetFX3I2CRegister(222, 6, value)
            If result <> HIDCommand.ErrorCode.HID_ACK Then
                MessageBoxHIDErrorCode(result, RequestType.Write)
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a six-byte ID through FX3 registers and then sets the factory-save register. The
    ''' first four bytes are fixed. The user's 12-bit value fills the rest: byte 4 is 0xF0 ORed with
    ''' its high nibble, and byte 5 is its low byte.
    ''' </summary>
    Private Sub btnSetFactory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetFactory.Click
        Try
            Dim Mac_ID As String
            Mac_ID = txtMacId.Text
            Dim mac_id_value As UInt16
            Dim datacheck(6) As Byte
            Dim hexChecked As String
            Dim val_MacReg As UInt16
            Dim result As HIDCommand.ErrorCode = HIDCommand.ErrorCode.HID_ACK
            hexChecked = ""
            ' The text must pass the short hex check before conversion; the message gives the
            ' accepted span as 0x000 to 0xFFF.
            If Not ValidateHexStringisShort(Mac_ID, hexChecked) Then
                MsgBox("Error The register must be a valid hexadecimal string from 0x000 to 0xFFF")
                Exit Sub
            End If

            mac_id_value = CShort("&H" & hexChecked)

            If mac_id_value >= 0 And mac_id_value <= 4095 Then
                If result = HIDCommand.ErrorCode.HID_ACK Then result = SetFX3Register(HIDCommand.FX3Register.REG_MAC_ADDR_0, &H70)
                If result = HIDCommand.ErrorCode.HID_ACK Then result = SetFX3Register(HIDCommand.FX3Register.REG_MAC_ADDR_1, &HB3)
                If result = HIDCommand.ErrorCode.HID_ACK Then result = SetFX3Register(HIDCommand.FX3Register.REG_MAC_ADDR_2, &HD5)
                If result = HIDCommand.ErrorCode.HID_ACK Then result = SetFX3Register(HIDCommand.FX3Register.REG_MAC_ADDR_3, &HE)

                ' For ID 0xA3C, the high nibble 0x0A gives byte 4 = 0xFA and the low byte gives
                ' byte 5 = 0x3C. Only elements 4 and 5 of datacheck are used.
                val_MacReg = &HF0 Or (mac_id_value And &HF00) >> 8
                datacheck(4) = val_MacReg
                val_MacReg = (mac_id_value And &HFF)
                datacheck(5) = val_MacReg
                ' The two ID bytes are written only if the four fixed bytes were all acknowledged,
                ' in order.
                If result = HIDCommand.ErrorCode.HID_ACK Then result = SetFX3Register(HIDCommand.FX3Register.REG_MAC_ADDR_4, datacheck(4))
                If result = HIDCommand.ErrorCode.HID_ACK Then result = SetFX3Register(HIDCommand.FX3Register.REG_MAC_ADDR_5, datacheck(5))
            Else
                MsgBox("Mac ID must be >= 0 and < 4096!")
                Exit Sub
            End If

            ' Register 225 is set to 1 only after all six ID bytes are written and acknowledged.
            ' btnEraseFactory writes 0 to the same register.
            If result <> HIDCommand.ErrorCode.HID_ACK Then
                MessageBoxHIDErrorCode(result, RequestType.Write)
                Exit Sub
            End If
            ' The result of the save command itself is not inspected.
            SetFX3Register(HIDCommand.FX3Command.FX3_CMD_SAVE_FACTORY, 1)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub


    Private Sub Button4_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEraseFactory.Click
        SetFX3Register(HIDCommand.FX3Command.FX3_CMD_SAVE_FACTORY, 0)
    End Sub

    ''' <summary>
    ''' Polls the device UART on each Timer4 tick while a device is detected. The code reads up to
    ''' 50 bytes into a 51-byte buffer and logs them in blue if any of the first 50 is non-zero.
    ''' </summary>
    Private Sub Timer4_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer4.Tick
        Dim result As HIDCommand.ErrorCode
        Dim Str As String
        Dim byteReceived() As Byte = New Byte(50) {}
        ' CheckSun is a local variable, so it restarts at 0 on each tick. Since bytes cannot be
        ' negative, a total above 0 means at least one of the first 50 bytes is non-zero.
        Dim CheckSun As Integer
        If myDeviceDetected Then
            result = ReadUart(0UL, 50, byteReceived)
            If result = HIDCommand.ErrorCode.HID_ACK Then
                For i As Integer = 0 To 49
                    CheckSun = CheckSun + byteReceived(i)
                Next

                If CheckSun > 0 Then
                    Dim singleStr As String
                    ' The whole buffer is decoded, including element 50, and zero bytes become NUL
                    ' characters in the text. Only carriage returns are removed before the text is
                    ' logged.
                    singleStr = System.Text.Encoding.ASCII.GetString(byteReceived)
                    Str = singleStr.Replace(Chr(13), "")
                    AddSerialToLog1(Str, Color.Blue)
                End If
            End If

        End If

    End Sub


End Class
