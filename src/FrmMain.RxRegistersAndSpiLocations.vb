' Drives a USB capture device from the main form: a polling tick tracks whether the device is
' attached, and a set of routines reads, writes, erases, dumps and verifies its HDMI receiver
' registers and SPI flash regions. The tick runs on Timer1. It turns Timer2 on or off and
' refreshes the device lists only when presence changes. The register buttons turn a combo-box map
' choice into an I2C address and send one byte over HID, pausing Timer2 while they run. The SPI
' routines take the region descriptor that GetDeviceSPILocation returns, work through it in
' sectors or read-sized chunks, retry while the device answers busy, and pump the UI message loop
' so a progress bar can update.
Imports USB3Debugger.HIDCommand
Imports System.Threading
Imports System.Text

Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Polls for the device. While a tick runs, console debug output and HID logging are switched
    ''' off; the Finally block restores both to the values saved at entry, even if the tick throws.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim OldEnableDebugConsoleWrite As Boolean = EnableDebugConsoleWrite
        Dim TempEnableLog As Boolean = False

        Try
            If Not MyHid Is Nothing Then
                ' The HID log flag is saved only when MyHid exists, so the Finally block restores
                ' it only under the same condition.
                TempEnableLog = MyHid.EnableLog
                MyHid.EnableLog = False
            End If

            EnableDebugConsoleWrite = False

            ' When the device is present, both connect buttons are enabled. When it is absent, the
            ' else branch clears every counter and status label and disables the controls.
            If isDevicePresent() Then
                enableButton(btnConnect, True)
                enableButton(btnDisconnect, True)

                ' Timer2 runs only while myDeviceDetected is set, and the Enabled checks avoid
                ' setting a value that is already in place.
                If myDeviceDetected Then
                    If Not Timer2.Enabled Then 'Enable watchdog timer
                        Timer2.Enabled = True
                    End If
                Else
                    If Timer2.Enabled Then 'Disable watchdog timer
                        Timer2.Enabled = False
                    End If
                End If

                ' DeviceIsDetected is used as an edge flag: the device lists and menus are rebuilt
                ' once, on the tick where the device first appears, not on every tick while it
                ' stays attached.
                If DeviceIsDetected = False Then
                    DeviceIsDetected = True
                    RefreshCyUSBDeviceList()
                    ListVideoCaptureDeviceInCombobox()
                    ListVideoCaptureDeviceInCombobox2()
                    ListAudioCaptureDeviceInCombobox()
                    ListAudioRendererInCombobox()

                    updatemenu()
                    updatemenu2()
                End If

                ' With auto-connect checked, Connect is called on every tick while the device is
                ' present.
                If Me.cbxAutoConnect.Checked Then
                    Connect()
                End If

                If Me.cbxAutoProgHD.Checked Then
                    ' Auto-programming acts only on a device reporting ProductID 4. It writes 1 to
                    ' FX3 register &H65, saves the configuration, waits 3 s, resets the FX3, waits
                    ' 3 s again, and reports success only if the device comes back with ProductID
                    ' 16.
                    If MyHid.DeviceAttributes.ProductID = 4 Then
                        Me.rtbTerminal.Clear()
                        AddStringToLogProg("New device detected.", Color.Black)
                        ' Timer1 is stopped so no further tick starts while this sequence and its
                        ' waits run. It is turned back on at the end of the sequence, or in the
                        ' Catch below when a call in it throws.
                        Timer1.Enabled = False
                        Connect()
                        AddStringToLogProg("Programming device into HD2USB3.", Color.Black)
                        Dim err_code As ErrorCode = SetFX3Register(&H65, &H1)

                        ' The return codes of the two register writes are overwritten and are not
                        ' checked before the reset.
                        err_code = SetFX3Register(FX3Command.FX3_CMD_SAVE_CONFIG, &H1)
                        VBLibraries.Utils.BaseUtility.Time.Wait(3000)

                        AddStringToLogProg("Reset device.", Color.Black)
                        ResetFX3()

                        VBLibraries.Utils.BaseUtility.Time.Wait(3000)
                        If isDevicePresent() Then
                            If MyHid.DeviceAttributes.ProductID = 16 Then
                                AddStringToLogProg("Device programmed to HD2USB3. Finished!", Color.Green)
                            End If
                        End If

                        Timer1.Enabled = True
                    End If
                End If

            Else
                ' This is the falling edge of the presence flag: the capture and audio device
                ' lists are rebuilt once, when the device disappears.
                If DeviceIsDetected = True Then
                    DeviceIsDetected = False
                    RefreshCyUSBDeviceList()
                    ListVideoCaptureDeviceInCombobox()
                    ListVideoCaptureDeviceInCombobox2()
                    ListAudioCaptureDeviceInCombobox()
                    ListAudioRendererInCombobox()
                End If

                ' Stopping Timer2 here covers a removal that happens while the watchdog is
                ' running.
                Timer2.Enabled = False
                lbPhyTrainErrs.Text = 0
                lbPhyCrc32Errs.Text = 0
                lbPhyCrc16Errs.Text = 0
                lbPhyCrc5Errs.Text = 0
                lbPhyDispErrs.Text = 0
                lbPhyUfwErrs.Text = 0
                lbPhyOfwErrs.Text = 0
                lbPhyDecErrs.Text = 0
                lbLink0.Text = 0
                lbLink1.Text = 0
                lbLink2.Text = 0
                lbLink3.Text = 0
                lbLink4.Text = 0
                lbLink5.Text = 0
                lbLink6.Text = 0
                lbLink7.Text = 0
                lbLink8.Text = 0
                lbLink9.Text = 0
                lbLink10.Text = 0
                lbLink11.Text = 0
                lbLink12.Text = 0
                lbLink13.Text = 0
                lbLink14.Text = 0

                lblFX3Version.Text = "Not connected!"
                lblFPGAVersion.Text = "Not connected!"
                lblEDIDVersion.Text = "Not connected!"
                lblVideoInputDetection.Text = "Not connected!"
                lblVideoInputDetection2.Text = "Not connected!"
                lblVendorPRoductID.Text = "Not connected!"
                lblMacAddress.Text = "Not connected!"
                lblIpAddress.Text = "Not connected!"
                lblAppVersion.Text = "Not connected!"
                EnableControl(False)

                enableButton(btnConnect, False)
                enableButton(btnDisconnect, False)

            End If


        Catch ex As Exception
            ' Timer1 may have been stopped by the auto-program sequence when an exception escaped
            ' from it, so it is re-enabled here. Any other exception from the tick is swallowed
            ' without a message.
            Timer1.Enabled = True
        Finally
            EnableDebugConsoleWrite = OldEnableDebugConsoleWrite
            If Not MyHid Is Nothing Then
                MyHid.EnableLog = TempEnableLog
            End If

        End Try


    End Sub
    ''' <summary>
    ''' Reads one register from the HDMI receiver map chosen in cbxHDMIRxMap and shows it as two hex
    ''' digits; for example, a value of 10 is shown as "0A". Timer2 is paused for the whole read,
    ''' and the Finally block turns it back on even on the Exit Sub path for invalid input.
    ''' </summary>
    Private Sub btnHDMIRxGetRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHDMIRxGetRegister.Click
        Timer2.Enabled = False
        Try
            txtHDMIRxValue.Text = ""
            Dim ResultString As String = ""
            Dim ADI_I2C_Address As Byte = 0
            Dim RegisterAddress As Byte = 0
            Dim RegisterValue As Byte = 0


            ' ValidateHexStringisByte gives back the cleaned hex text in ResultString, and
            ' prefixing it with "&H" lets CByte parse it as hexadecimal; for example, "1F" becomes
            ' 31.
            If ValidateHexStringisByte(txtHDMIRxRegister.Text, ResultString) = False Then
                MsgBox("Error The register must be a valid hexadecimal string from 0x00 to 0xFF")
                Exit Sub
            End If
            RegisterAddress = CByte("&H" & ResultString)

            ' This can throw for an unsupported map selection, and the Catch below reports that as
            ' a message box.
            ADI_I2C_Address = GetGUISelectedHMDIRxMapAddress()

            Dim err As ErrorCode = GetFX3I2CRegister(ADI_I2C_Address, RegisterAddress, RegisterValue)

            If err = ErrorCode.HID_ACK Then
                txtHDMIRxValue.Text = String.Format("{0:X2}", RegisterValue)
            Else
                MessageBoxHIDErrorCode(err, RequestType.Unspecified)
            End If


        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            Timer2.Enabled = True
        End Try

    End Sub
    ''' <summary>
    ''' Casts the combo box position straight to HDMIRxMap, so the order of the combo box items must
    ''' match the order of the enum values. A SelectedIndex of -1 (nothing selected) matches no
    ''' named case in the callers.
    ''' </summary>
    Public Function GetGUISelectedHMDIRxMap() As HDMIRxMap
        Return CType(cbxHDMIRxMap.SelectedIndex, HDMIRxMap)
    End Function

    ''' <summary>
    ''' Maps the selected map of the first receiver to its I2C address. An index that matches no
    ''' listed map, including -1, reaches Case Else and throws.
    ''' </summary>
    Public Function GetGUISelectedHMDIRxMapAddress() As Byte

        Dim ADI_I2C_Address As Byte
        Select Case GetGUISelectedHMDIRxMap()
            Case HDMIRxMap.IO
                ADI_I2C_Address = ADV_I2C_ADDRESS_IO
            Case HDMIRxMap.CEC
                ADI_I2C_Address = ADV_I2C_ADDRESS_CEC
            Case HDMIRxMap.INFO
                ADI_I2C_Address = ADV_I2C_ADDRESS_INFO
            Case HDMIRxMap.DPLL
                ADI_I2C_Address = ADV_I2C_ADDRESS_DPLL
            Case HDMIRxMap.KSV
                ADI_I2C_Address = ADV_I2C_ADDRESS_KSV
            Case HDMIRxMap.EDID
                ADI_I2C_Address = ADV_I2C_ADDRESS_EDID
            Case HDMIRxMap.HDMI
                ADI_I2C_Address = ADV_I2C_ADDRESS_HDMI
            Case HDMIRxMap.CP
                ADI_I2C_Address = ADV_I2C_ADDRESS_CP
            Case HDMIRxMap.SDP
            Case Else
                Throw New Exception("GetGUISelectedHMDIRxMapAddress: cbxHDMIRxMap as an invalid index!:")
        End Select

        Return ADI_I2C_Address

    End Function
    ''' <summary>
    ''' Same cast as GetGUISelectedHMDIRxMap, but for the second receiver's combo box, so
    ''' cbxHDMIRxMap2 must also list its items in enum order.
    ''' </summary>
    Public Function GetGUISelectedHMDIRxMap2() As HDMIRxMap
        Return CType(cbxHDMIRxMap2.SelectedIndex, HDMIRxMap)
    End Function

    ''' <summary>
    ''' Second-receiver counterpart of GetGUISelectedHMDIRxMapAddress. It covers the wider set of
    ''' maps, from IO through VDP, using the _2 address constants, and throws for any other index.
    ''' </summary>
    Public Function GetGUISelectedHMDIRxMapAddress2() As Byte
        Select Case GetGUISelectedHMDIRxMap2()
            Case HDMIRxMap.IO
                Return ADV_I2C_ADDRESS_IO_2
            Case HDMIRxMap.CEC
                Return ADV_I2C_ADDRESS_CEC_2
            Case HDMIRxMap.INFO
                Return ADV_I2C_ADDRESS_INFO_2
            Case HDMIRxMap.DPLL
                Return ADV_I2C_ADDRESS_DPLL_2
            Case HDMIRxMap.KSV
                Return ADV_I2C_ADDRESS_KSV_2
            Case HDMIRxMap.EDID
                Return ADV_I2C_ADDRESS_EDID_2
            Case HDMIRxMap.HDMI
                Return ADV_I2C_ADDRESS_HDMI_2
            Case HDMIRxMap.CP
                Return ADV_I2C_ADDRESS_CP_2
            Case HDMIRxMap.SDP
                Return ADV_I2C_ADDRESS_SDP_2
            Case HDMIRxMap.SDPIO
                Return ADV_I2C_ADDRESS_SDPIO_2
            Case HDMIRxMap.AVLINK
                Return ADV_I2C_ADDRESS_AVLINK_2
            Case HDMIRxMap.AFE
                Return ADV_I2C_ADDRESS_AFE_2
            Case HDMIRxMap.VDP
                Return ADV_I2C_ADDRESS_VDP_2

            Case Else
                Throw New Exception("GetGUISelectedHMDIRxMapAddress: cbxHDMIRxMap as an invalid index!:")
        End Select

    End Function

    ''' <summary>
    ''' Resolves a map passed by the caller rather than the GUI selection, using the first
    ''' receiver's address constants for the eight maps from IO to CP.
    ''' </summary>
    Public Function GetHMDIRxMapAddress(ByVal map As HDMIRxMap) As Byte

        Dim ADI_I2C_Address As Byte
        Select Case map
            Case HDMIRxMap.IO
                ADI_I2C_Address = ADV_I2C_ADDRESS_IO
            Case HDMIRxMap.CEC
                ADI_I2C_Address = ADV_I2C_ADDRESS_CEC
            Case HDMIRxMap.INFO
                ADI_I2C_Address = ADV_I2C_ADDRESS_INFO
            Case HDMIRxMap.DPLL
                ADI_I2C_Address = ADV_I2C_ADDRESS_DPLL
            Case HDMIRxMap.KSV
                ADI_I2C_Address = ADV_I2C_ADDRESS_KSV
            Case HDMIRxMap.EDID
                ADI_I2C_Address = ADV_I2C_ADDRESS_EDID
            Case HDMIRxMap.HDMI
                ADI_I2C_Address = ADV_I2C_ADDRESS_HDMI
            Case HDMIRxMap.CP
                ADI_I2C_Address = ADV_I2C_ADDRESS_CP
        End Select

        Return ADI_I2C_Address

    End Function


    ''' <summary>
    ''' Writes one byte to the selected receiver map. The register and the value are both validated
    ''' before anything is sent, so an invalid value makes no I2C write. Timer2 is paused and then
    ''' restored in Finally, as in the read handler.
    ''' </summary>
    Private Sub btnHDMIRxSetRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHDMIRxSetRegister.Click
        Timer2.Enabled = False
        Try

            Dim ResultString As String = ""
            Dim ADI_I2C_Address As Byte = 0
            Dim RegisterAddress As Byte = 0
            Dim RegisterValue As Byte = 0

            If ValidateHexStringisByte(txtHDMIRxRegister.Text, ResultString) = False Then
                MsgBox("Error The register must be a valid hexadecimal string from 0x00 to 0xFF")
                Exit Sub
            End If
            RegisterAddress = CByte("&H" & ResultString)

            ' ResultString is reused: the register address has already been converted above, so
            ' the buffer can safely hold the value's text now.
            If ValidateHexStringisByte(txtHDMIRxValue.Text, ResultString) = False Then
                MsgBox("Error The registe valuer must be a valid hexadecimal string from 0x00 to 0xFF")
                Exit Sub
            End If
            RegisterValue = CByte("&H" & ResultString)
            ADI_I2C_Address = GetGUISelectedHMDIRxMapAddress()


            Dim err As ErrorCode = SetFX3I2CRegister(ADI_I2C_Address, RegisterAddress, RegisterValue)

            ' A successful write gives no feedback. Only a code other than HID_ACK shows a
            ' message.
            If err = ErrorCode.HID_ACK Then
            Else
                MessageBoxHIDErrorCode(err, RequestType.Unspecified)
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            Timer2.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Read-modify-write of the FX3 general register that sets bit 0 and keeps the other bits; for
    ''' example, a read of &amp;H06 is written back as &amp;H07. If the read fails, its error code
    ''' is returned and nothing is written.
    ''' </summary>
    Public Function StopFPGADownload() As ErrorCode
        Dim ButtonsStatus As Byte

        Dim err As ErrorCode = GetFX3Register(FX3Register.GeneralRegister, ButtonsStatus)
        If err = ErrorCode.HID_ACK Then
            ButtonsStatus = ButtonsStatus Or 1
        Else
            Return err
        End If
        err = SetFX3Register(FX3Register.GeneralRegister, ButtonsStatus)

        Return err

    End Function

    ''' <summary>
    ''' Reads the flash chip type from the FX3 and returns the CommandBuilder region descriptor for
    ''' that chip and the requested location. FPGA2 exists only for the W25Q16. Every failure path
    ''' shows a message and returns Nothing, which the erase, save and verify routines check for
    ''' before they do anything.
    ''' </summary>
    Public Function GetDeviceSPILocation(ByVal Location As SPILocationDesc) As SPIEPROMLocation

        Try
            Dim EPROMMake As Byte = &HFF
            If CommandBuilder Is Nothing Then
                MsgBox("CommandBuilder is nothing!")
                Return Nothing
            End If

            ' EPROMMake is compared only after the read returns HID_ACK, so its starting value of
            ' &HFF never chooses a chip.
            Dim err As ErrorCode = GetFX3Register(FX3Register.SPIType, EPROMMake)

            If err = ErrorCode.HID_ACK Then
                If EPROMMake = EEPROM.M25P40 Then
                    If Location = SPILocationDesc.EDID Then
                        Return CommandBuilder.EDIDInM25P40
                    ElseIf Location = SPILocationDesc.FX3 Then
                        Return CommandBuilder.FX3FirmwareInM25P40
                    ElseIf Location = SPILocationDesc.FPGA Then
                        Return CommandBuilder.FPGABitStreamInM25P40
                    Else
                        MsgBox("Invalid SPI location!")
                        Return Nothing
                    End If
                ElseIf EPROMMake = EEPROM.M25P80 Then
                    If Location = SPILocationDesc.EDID Then
                        Return CommandBuilder.EDIDInM25P80
                    ElseIf Location = SPILocationDesc.FX3 Then
                        Return CommandBuilder.FX3FirmwareInM25P80
                    ElseIf Location = SPILocationDesc.FPGA Then
                        Return CommandBuilder.FPGABitStreamInM25P80
                    Else
                        MsgBox("Invalid SPI location!")
                        Return Nothing
                    End If
                ElseIf EPROMMake = EEPROM.W25Q16 Then
                    If Location = SPILocationDesc.EDID Then
                        Return CommandBuilder.EDIDInW25Q16
                    ElseIf Location = SPILocationDesc.FX3 Then
                        Return CommandBuilder.FX3FirmwareInW25Q16
                    ElseIf Location = SPILocationDesc.FPGA Then
                        Return CommandBuilder.FPGABitStreamInW25Q16
                    ElseIf Location = SPILocationDesc.FPGA2 Then
                        Return CommandBuilder.FPGA2BitStreamInW25Q16
                    Else
                        MsgBox("Invalid SPI location!")
                        Return Nothing
                    End If
                Else
                    MsgBox("Unsupported EEPROM")
                    Return Nothing
                End If

            Else
                MessageBoxHIDErrorCode(err, RequestType.Read)
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            ' After an exception, control falls through to the final Return Nothing.
            Exit Try
        End Try

        Return Nothing

    End Function
    ''' <summary>
    ''' Erases every sector from FirstSector to LastSector, inclusive. For example, sectors 2 to 5
    ''' give 4 sectors, and the bar moves to 25, 50, 75 and then 100. Returns False as soon as any
    ''' erase request fails with something other than busy.
    ''' </summary>
    Public Function SPILocationErase(ByVal SPILocation As SPIEPROMLocation, ByRef ProgressBar As ProgressBar) As Boolean

        Try
            ProgressBar.Value = 0
            My.Application.DoEvents()
            If SPILocation Is Nothing Then
                MsgBox("Unable to get SPI description from FX3")
                Return False
            End If

            Dim NumberOfSectorToErase As Integer = SPILocation.LastSector - SPILocation.FirstSector + 1
            Dim SectorErased As Integer = 0

            ' The loop variable is a Byte, so sector numbers are limited to the range 0 to 255.
            For i As Byte = SPILocation.FirstSector To SPILocation.LastSector

                Dim err As ErrorCode = ErrorCode.HID_BUSY
                ' HID_BUSY is not treated as a failure: the same sector's erase is simply sent
                ' again until the device acknowledges it.
                While err <> ErrorCode.HID_ACK
                    err = EraseSPISector(i)
                    If err = ErrorCode.HID_ACK Then
                    ElseIf err = ErrorCode.HID_BUSY Then
                    Else
                        MessageBoxHIDErrorCode(err, RequestType.Unspecified)
                        Return False
                    End If
                End While
                ' After the erase is accepted, the work-in-progress query runs once. Any answer
                ' other than ACK or busy adds a 3-second wait before the next sector.
                err = EraseWipSPISector(i)
                If err = ErrorCode.HID_ACK Then
                ElseIf err = ErrorCode.HID_BUSY Then
                Else
                    VBLibraries.Utils.BaseUtility.Time.Wait(3000)
                End If

                SectorErased = SectorErased + 1
                ' The integer division of SectorErased*100 by the sector count can round, so the
                ' bar is set to exactly 100 after the loop.
                ProgressBar.Value = (SectorErased * 100) / NumberOfSectorToErase
                My.Application.DoEvents()
            Next

            ProgressBar.Value = 100
            My.Application.DoEvents()
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Exit Try
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Dumps Size bytes of a flash region to a file, in chunks of at most MAXIMUM_SPI_READ_SIZE.
    ''' Each chunk's read is retried while the device reports busy. The file is created or truncated
    ''' before the first read.
    ''' </summary>
    Public Function SPILocationSaveAs(ByVal SPILocation As SPIEPROMLocation, ByRef ProgressBar As ProgressBar, ByVal Filename As String) As Boolean
        Try
            ProgressBar.Value = 0
            My.Application.DoEvents()

            If SPILocation Is Nothing Then
                MsgBox("Unable to get SPI description from FX3")
                Return False
            End If

            ' If File.Open throws here, the outer Catch reports it, and no writer exists that
            ' would need closing.
            Dim BinWriter As New System.IO.BinaryWriter(System.IO.File.Open(Filename, System.IO.FileMode.Create), Encoding.Default)
            Dim Data(58) As Byte

            Dim total As Long = SPILocation.Size
            Try
                ' FPGA regions are read starting 256 bytes past FirstAddressActive, but the length
                ' read is still the full Size.
                Dim Address As ULong = SPILocation.FirstAddressActive
                Dim AddressIncrement As ULong = 0
                If SPILocation.Dextination = SPILocationDesc.FPGA Then
                    Address = Address + 256UL
                End If

                Do
                    My.Application.DoEvents()
                    Thread.Sleep(1)

                    Dim SizeToRead As Integer = MAXIMUM_SPI_READ_SIZE
                    ' The last chunk is trimmed to whatever remains. For example, with 100 bytes
                    ' left and a larger read limit, exactly 100 bytes are read and written.
                    If AddressIncrement + SizeToRead > SPILocation.Size Then
                        SizeToRead = SPILocation.Size - AddressIncrement
                    End If
                    ' A chunk size of zero happens only when Size is already used up, for example
                    ' when Size is 0. The method then finishes with the bar at 100.
                    If SizeToRead > 0 Then
                        Dim err As ErrorCode = ErrorCode.HID_NO_RESPONSE_OR_INVALID
                        While err <> ErrorCode.HID_ACK
                            err = ReadSPIEEPROM(Address, SizeToRead, Data)

                            If err = ErrorCode.HID_ACK Then
                            ElseIf err = ErrorCode.HID_BUSY Then
                            Else
                                MessageBoxHIDErrorCode(err, RequestType.Unspecified)
                                Return False
                            End If
                        End While
                        ' Only the first SizeToRead bytes of Data are written, so bytes left in
                        ' the buffer from an earlier, longer chunk never reach the file.
                        BinWriter.Write(Data, 0, SizeToRead)
                        Address = Address + SizeToRead
                        AddressIncrement = AddressIncrement + SizeToRead
                    Else
                        ProgressBar.Value = 100
                        Return True
                    End If
                    ' Progress is the number of bytes read so far as a percentage of Size; for
                    ' example, 512 of 2048 gives 25.
                    ProgressBar.Value = (AddressIncrement * 100) / total
                    My.Application.DoEvents()
                Loop Until AddressIncrement >= SPILocation.Size

                ProgressBar.Value = 100
                My.Application.DoEvents()
            Catch ex As Exception
                MsgBox(ex.ToString)
                Return False
            Finally
                ' The writer is closed on every exit from the inner Try, including the early
                ' Return False paths for read errors.
                BinWriter.Close()
            End Try

            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Exit Try
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Compares a file with the flash contents, chunk by chunk, starting at the same address
    ''' SPILocationSaveAs uses, so that dumps from it can be checked. Stops at the first byte that
    ''' differs, reporting its address, and returns True only if every byte that was compared
    ''' matched.
    ''' </summary>
    Public Function SPILocationVerifyFromFile(ByVal SPILocation As SPIEPROMLocation, ByRef ProgressBar As ProgressBar, ByVal Filename As String) As Boolean
        Try
            ProgressBar.Value = 0
            My.Application.DoEvents()
            If SPILocation Is Nothing Then
                MsgBox("Unable to get SPI description from FX3")
                Return False
            End If

            If My.Computer.FileSystem.FileExists(Filename) = False Then
                MsgBox("Selected file does not exist!")
                Return False
            End If

            Dim BinReader As New System.IO.BinaryReader(System.IO.File.Open(Filename, System.IO.FileMode.Open), Encoding.Default)
            Dim DataFromFile(58) As Byte
            Dim DataFromDevice(58) As Byte

            Try
                Dim MyFileInfo As New System.IO.FileInfo(Filename)
                ' The file length, not the region size, sets how much is compared and scales the
                ' progress bar. A file larger than the region is rejected before any read.
                Dim total As Long = MyFileInfo.Length
                Dim address As ULong = SPILocation.FirstAddressActive
                Dim AddressIncrement As ULong = 0

                If SPILocation.Dextination = SPILocationDesc.FPGA Then
                    address = address + 256UL
                End If

                If total > SPILocation.Size Then
                    MsgBox("The binary file is too big compare to SPI location!")
                    Return False
                End If

                Do
                    My.Application.DoEvents()
                    Thread.Sleep(1)

                    Dim SizeRead As Integer = 0
                    ' Each file chunk sets the size of the matching device read, so both buffers
                    ' hold the same number of meaningful bytes.
                    SizeRead = BinReader.Read(DataFromFile, 0, MAXIMUM_SPI_READ_SIZE)
                    If SizeRead > 0 Then
                        Dim err As ErrorCode = ErrorCode.HID_NO_RESPONSE_OR_INVALID
                        While err <> ErrorCode.HID_ACK
                            err = ReadSPIEEPROM(address, SizeRead, DataFromDevice)

                            If err = ErrorCode.HID_ACK Then
                            ElseIf err = ErrorCode.HID_BUSY Then
                            Else
                                MessageBoxHIDErrorCode(err, RequestType.Unspecified)
                                Return False
                            End If
                        End While

                        If DataFromDevice.Length <> DataFromFile.Length Then
                        End If

                        ' Only the first SizeRead bytes are compared. For example, a mismatch at
                        ' offset 3 of a chunk starting at &H010000 is reported as address
                        ' 0x010003.
                        For AddOffsett As Integer = 0 To SizeRead - 1
                            If DataFromDevice(AddOffsett) <> DataFromFile(AddOffsett) Then
                                MsgBox(String.Format("Error at Address 0x{0:X6}: Data from EEPROM 0x{1:X2} != Data from File 0x{2:X2}", CULng(address + AddOffsett), DataFromDevice(AddOffsett), DataFromFile(AddOffsett)))
                                Return False
                            End If
                        Next

                        address = address + CULng(SizeRead)
                        AddressIncrement = AddressIncrement + CULng(SizeRead)
                    End If
                    ' Progress uses total, the file length in bytes; for example, 300 of 1200
                    ' bytes compared gives 25.
                    ProgressBar.Value = (AddressIncrement * 100) / total
                    My.Application.DoEvents()
                Loop Until BinReader.PeekChar = -1 OrElse AddressIncrement >= SPILocation.Size

                ProgressBar.Value = 100
                My.Application.DoEvents()
            Catch ex As Exception
                MsgBox(ex.ToString)
                Return False
            Finally
                ' The reader is closed on every exit from the inner Try, including when a mismatch
                ' returns False.
                BinReader.Close()
            End Try

            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Exit Try
        End Try

        Return False
    End Function

End Class
