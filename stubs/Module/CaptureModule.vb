' Stand-in for the USB3 capture module itself: its FX3 firmware (registers and command triggers), the FPGA, both HDMI
' receivers, the RTC, the SPI flash (W25Q16), the SDI sensor, the descriptor store and the UART to the i.MX6 board.
' It answers the HID packets of the program as the real module would. One module per process; its state lives in
' memory and starts fresh with each run (a run is a power-up). The HID API stand-in (stubs/HidApi) and the CyUSB
' stand-in (stubs/CyUSB) front this same module.

Namespace ModuleStandIn

    Public Enum BootMode
        Firmware        ' module firmware runs: the HID interface is present
        Bootloader      ' FX3 ROM bootloader: no HID; CyUSB lists VID 04B4 PID 00F3
        BootProgrammer  ' Cypress boot programmer loaded in RAM: no HID; CyUSB lists PID 4720
    End Enum

    Public Class CaptureModule

        Public Const VendorID As UShort = &H2997US
        Public Const DefaultProductID As UShort = &HFUS
        ''' <summary>Environment variable that picks the product ID at power-up: decimal, or hex with 0x.</summary>
        Public Const ProductIDVariable As String = "USB3MODULE_PID"

        Friend Const FlashSize As Integer = &H200000
        Private Const SectorSize As Integer = &H10000
        Friend Const FpgaRegion As Integer = &H30000
        Private Const FpgaRegionSize As Integer = &H155CC0
        Friend Const Fpga2Region As Integer = &H100000
        Friend Const FactoryBlock As Integer = &H1D0000
        Friend Const EdidRegion As Integer = &H1E0000
        Private Const ConfigBlock As Integer = &H1F0000

        ' Status codes of the module (enum ErrorCode of the program).
        Private Const ACK As Byte = 0
        Private Const BAD_CMD_NUM As Byte = 2
        Private Const BAD_LENGTH As Byte = 3
        Private Const BAD_ADDR As Byte = 4
        Private Const BAD_DATA_LENGTH As Byte = 6
        Private Const I2C_NO_ANSWER As Byte = 8
        Private Const NOT_SUPPORTED As Byte = 10
        Private Const REG_ACCESS_NOT_SUPPORTED As Byte = 11
        Private Const FPGA_NOT_CONFIGURED As Byte = 12

        Private Const SdiSize As Integer = &H10000
        Private Const RtcAddress As Byte = &HDE

        Private Shared _instance As CaptureModule

        Private ReadOnly _flash(FlashSize - 1) As Byte
        Private ReadOnly _basePid As UShort
        Private _pid As UShort
        Private _mode As BootMode
        Private ReadOnly _fx3(255) As Byte
        Private _currentInput As Byte
        Private _resetRequested As Boolean
        Private _fpgaConfigured As Boolean
        Private ReadOnly _fpgaConfig(255) As Byte
        Private ReadOnly _fpgaStatus(255) As Byte
        Private ReadOnly _i2c As New Dictionary(Of Byte, Byte())
        Private ReadOnly _rtc(255) As Byte
        Private _rtcSetAt As DateTime
        Private ReadOnly _sdi As New Dictionary(Of Integer, UShort)
        Private ReadOnly _descriptor(255) As Byte
        Private ReadOnly _console As New BoardConsole

        ''' <summary>Raised (synchronously) whenever Mode changes.</summary>
        Public Event ModeChanged As EventHandler

        Public Shared ReadOnly Property Instance As CaptureModule
            Get
                If _instance Is Nothing Then _instance = New CaptureModule
                Return _instance
            End Get
        End Property

        Private Sub New()
            _basePid = ProductIDFromEnvironment()
            FactoryContent.Write(_flash)
            ' The battery-backed RTC runs on the time of this machine.
            _rtc(0) = &H80
            _rtc(3) = &H8
            SetRtc(DateTime.Now)
            _rtcSetAt = DateTime.Now
            Dim text As Byte() = Encoding.ASCII.GetBytes("USB3 capture module")
            Array.Copy(text, _descriptor, text.Length)
            Boot()
        End Sub

        Public ReadOnly Property Mode As BootMode
            Get
                Return _mode
            End Get
        End Property

        ''' <summary>The SPI flash, W25Q16, 2 MiB. Writes into this array are writes into the flash.</summary>
        Public ReadOnly Property Flash As Byte()
            Get
                Return _flash
            End Get
        End Property

        ''' <summary>The HID product ID in force.</summary>
        Public ReadOnly Property ProductID As UShort
            Get
                Return _pid
            End Get
        End Property

        ''' <summary>Boots from flash: bytes 0-1 = "CY" run the firmware, anything else the ROM bootloader.</summary>
        Public Sub Reset()
            If _flash(0) = &H43 AndAlso _flash(1) = &H59 Then
                StartFirmware()
            Else
                SetMode(BootMode.Bootloader)
            End If
        End Sub

        ''' <summary>A firmware image was run from RAM.</summary>
        Public Sub RunFirmware()
            StartFirmware()
        End Sub

        ''' <summary>The boot programmer was run from RAM.</summary>
        Public Sub RunBootProgrammer()
            SetMode(BootMode.BootProgrammer)
        End Sub

        ''' <summary>
        ''' Answers one output report (64 bytes, without its ID byte) with the 64-byte input report the module holds for
        ''' the next GET_REPORT. Nothing when the firmware does not run (there is no HID then).
        ''' </summary>
        Public Function HandleReport(request As Byte()) As Byte()
            If _mode <> BootMode.Firmware OrElse request Is Nothing Then Return Nothing
            Dim packet(63) As Byte
            Array.Copy(request, packet, Math.Min(64, request.Length))

            Dim data As Byte() = Nothing
            Dim status As Byte = Execute(packet, data)

            Dim reply(63) As Byte
            reply(0) = packet(0)
            reply(1) = packet(1)
            reply(3) = status
            If status = ACK AndAlso data IsNot Nothing Then
                reply(2) = CByte(1 + data.Length)
                Array.Copy(data, 0, reply, 4, data.Length)
            Else
                reply(2) = 1
            End If

            ' A reset written to register 0xFF is acknowledged first, then the FX3 re-boots from flash.
            If _resetRequested Then
                _resetRequested = False
                Reset()
            End If
            Return reply
        End Function

        Private Sub Boot()
            Reset()
        End Sub

        Private Sub SetMode(mode As BootMode)
            If mode = _mode Then Return
            _mode = mode
            RaiseEvent ModeChanged(Me, EventArgs.Empty)
        End Sub

        Private Shared Function ProductIDFromEnvironment() As UShort
            Dim text As String = Environment.GetEnvironmentVariable(ProductIDVariable)
            If String.IsNullOrEmpty(text) Then Return DefaultProductID
            text = text.Trim()
            Dim value As Integer
            If text.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then
                If Integer.TryParse(text.Substring(2), Globalization.NumberStyles.HexNumber, Nothing, value) AndAlso value >= 0 AndAlso value <= &HFFFF Then Return CUShort(value)
            ElseIf Integer.TryParse(text, value) AndAlso value >= 0 AndAlso value <= &HFFFF Then
                Return CUShort(value)
            End If
            Return DefaultProductID
        End Function

#Region "Firmware start"

        ' FX3 registers 0x00-0x21 as the firmware sets them at start (1920x1080@60 on input 1, 1280x720@50 on input 2).
        Private Shared ReadOnly StartRegisters As Byte() = {
            &H7, &H2, &H2, &H52, &H2, &H7, &H80, &H4, &H38, &H17, &H70, &H1, &H5, &H0, &H5, &H0,
            &H2, &HD0, &H13, &H88, &H1, &H1, &H2, &H3, &H21, &H0, &H0, &H0, &H0, &H0, &H0, &H1,
            &H7, &HAC}

        ' PIP0 then PIP1 windows (left, top, right, bottom) on the 1920x1080 output for the layouts 0-7 (ViewMode).
        Private Shared ReadOnly Layouts As Integer()() = {
            New Integer() {0, 0, 1919, 1079, 0, 0, 0, 0},
            New Integer() {0, 0, 0, 0, 0, 0, 1919, 1079},
            New Integer() {0, 270, 959, 809, 960, 270, 1919, 809},
            New Integer() {0, 0, 1439, 809, 1440, 810, 1919, 1079},
            New Integer() {0, 0, 1919, 1079, 0, 0, 639, 359},
            New Integer() {0, 0, 1919, 1079, 1280, 0, 1919, 359},
            New Integer() {0, 0, 1919, 1079, 0, 720, 639, 1079},
            New Integer() {0, 0, 1919, 1079, 1280, 720, 1919, 1079}}

        Private Sub StartFirmware()
            Array.Clear(_fx3, 0, _fx3.Length)
            Array.Copy(StartRegisters, _fx3, StartRegisters.Length)
            _fx3(&H89) = 1
            ' IP address 127.0.0.1
            _fx3(&H90) = 127
            _fx3(&H93) = 1

            ' Factory data (serial number, MAC) and the saved configuration come from the flash.
            If HasBlock(FactoryBlock, "FAC") Then
                Array.Copy(_flash, FactoryBlock + 4, _fx3, &H60, 4)
                Array.Copy(_flash, FactoryBlock + 8, _fx3, &H94, 6)
            End If
            If HasBlock(ConfigBlock, "CFG") Then
                _fx3(&H64) = _flash(ConfigBlock + 4)
                _fx3(&H65) = _flash(ConfigBlock + 5)
                _fx3(&H78) = _flash(ConfigBlock + 6)
                Array.Copy(_flash, ConfigBlock + 7, _fx3, &H79, 16)
                _currentInput = _flash(ConfigBlock + 23)
            Else
                SetLayout(7)
                _currentInput = 0
            End If

            ' A saved device id changes the product: 1 = HD2USB3 (16), 2 = 4K2USB3 (4).
            Select Case _fx3(&H65)
                Case 1
                    _pid = 16
                Case 2
                    _pid = 4
                Case Else
                    _pid = _basePid
            End Select

            ConfigureFpga()
            SetUpReceivers()
            SetMode(BootMode.Firmware)
        End Sub

        Private Function HasBlock(offset As Integer, tag As String) As Boolean
            For i As Integer = 0 To 2
                If _flash(offset + i) <> AscW(tag(i)) Then Return False
            Next
            Return _flash(offset + 3) = 1
        End Function

        ' The FPGA loads its bitstream from the flash when the header at the FPGA region is valid: bytes 0-3 the length
        ' (little-endian), byte 4 = (256 - sum of bytes 0-3) mod 256, the bitstream at +256.
        Private Sub ConfigureFpga()
            Dim length As Integer = BitConverter.ToInt32(_flash, FpgaRegion)
            Dim sum As Integer = 0
            For i As Integer = 0 To 3
                sum += _flash(FpgaRegion + i)
            Next
            _fpgaConfigured = length > 0 AndAlso length <= FpgaRegionSize - 256 AndAlso
                              _flash(FpgaRegion + 4) = (256 - (sum Mod 256)) Mod 256
            Array.Clear(_fpgaConfig, 0, 256)
            Array.Clear(_fpgaStatus, 0, 256)
            If _fpgaConfigured Then
                _fpgaStatus(0) = &H52  ' version 5.2
                _fpgaStatus(1) = &HC9  ' line period 1481 x 10 ns (1080p60)
                _fpgaStatus(2) = &H5
                _fpgaStatus(3) = &HAB
                _fpgaStatus(4) = &H1   ' bitstream and key check OK
                _fpgaStatus(16) = &H7B ' line period fraction /256
                _fx3(3) = _fpgaStatus(0)
            Else
                _fx3(3) = &HFF
            End If
        End Sub

        ' Two HDMI receivers, each with IO, CEC, INFO, DPLL, KSV, EDID, HDMI and CP maps. Their I2C addresses depend on
        ' the product, as the program sets them in FindTheHid. Receiver 1 sees 1080p60, receiver 2 720p50.
        Private Sub SetUpReceivers()
            _i2c.Clear()
            Dim pairedProducts As Integer() = {9, 10, 13, 14, 15, 18, 20, 22}
            Dim paired As Boolean = Array.IndexOf(pairedProducts, CInt(_pid)) >= 0
            Dim first As Byte() = If(paired, New Byte() {&H98, &H82, &H7D, &H4E, &H66, &H5C, &H7A, &H46},
                                              New Byte() {&H98, &H80, &H7C, &H4C, &H64, &H6C, &H68, &H44})
            Dim second As Byte() = If(paired, New Byte() {&H40, &H80, &H7C, &H4C, &H64, &H6C, &H68, &H44},
                                               New Byte() {&H9A, &H82, &H7D, &H4E, &H66, &H5C, &H7A, &H46})
            ' The EDID is loaded from the flash EDID region when it holds one.
            Dim edid As Byte() = FactoryContent.BuildEdid()
            If _flash(EdidRegion) = 0 AndAlso _flash(EdidRegion + 1) = &HFF AndAlso _flash(EdidRegion + 7) = 0 Then
                Array.Copy(_flash, EdidRegion, edid, 0, 256)
            End If
            AddReceiver(first, edid, 1920, 1080, 2200, 1125)
            AddReceiver(second, edid, 1280, 720, 1980, 750)
            ' Further maps of the second receiver: SDP, SDP IO, AVLINK and VDP (its AFE map shares 0x4C).
            For Each address As Byte In New Byte() {&H90, &H94, &H84, &H48}
                _i2c(address) = New Byte(255) {}
            Next
        End Sub

        Private Sub AddReceiver(addresses As Byte(), edid As Byte(), width As Integer, height As Integer, totalWidth As Integer, totalLines As Integer)
            For Each address As Byte In addresses
                _i2c(address) = New Byte(255) {}
            Next
            Dim io As Byte() = _i2c(addresses(0))
            io(&HEA) = &H20 ' chip revision
            io(&HEB) = &H51
            Array.Copy(edid, _i2c(addresses(5)), 256)
            Dim hdmi As Byte() = _i2c(addresses(6))
            hdmi(&H7) = CByte(&HA0 Or (width >> 8))
            hdmi(&H8) = CByte(width And &HFF)
            hdmi(&H9) = CByte(height >> 8)
            hdmi(&HA) = CByte(height And &HFF)
            hdmi(&H1E) = CByte(totalWidth >> 8)
            hdmi(&H1F) = CByte(totalWidth And &HFF)
            hdmi(&H26) = CByte((totalLines * 2) >> 8)
            hdmi(&H27) = CByte((totalLines * 2) And &HFF)
        End Sub

#End Region

#Region "Packets"

        Private Shared Function Address24(p As Byte(), index As Integer) As Integer
            Return (CInt(p(index)) << 16) Or (CInt(p(index + 1)) << 8) Or p(index + 2)
        End Function

        Private Shared Function Slice(source As Byte(), start As Integer, count As Integer) As Byte()
            Dim result(count - 1) As Byte
            For i As Integer = 0 To count - 1
                result(i) = source((start + i) Mod source.Length)
            Next
            Return result
        End Function

        ' Runs one packet: [0] id, [1] command, [2] L, [3..] payload. Returns the status; data holds the read bytes.
        Private Function Execute(packet As Byte(), ByRef data As Byte()) As Byte
            Dim command As Integer = packet(1)
            Dim L As Integer = packet(2)
            If command > 16 Then Return BAD_CMD_NUM
            If command = 5 Then Return NOT_SUPPORTED ' HID_SET_BOOT_CMD
            If 3 + L > 64 Then Return BAD_LENGTH
            Dim p(L - 1) As Byte
            Array.Copy(packet, 3, p, 0, L)

            Select Case command
                Case 0 ' I2C write: address, register, data
                    If L < 2 Then Return BAD_LENGTH
                    Dim map As Byte() = I2CMap(p(0))
                    If map Is Nothing Then Return I2C_NO_ANSWER
                    For i As Integer = 0 To L - 3
                        map((p(1) + i) And &HFF) = p(2 + i)
                    Next
                    If p(0) = RtcAddress AndAlso p(1) <= 6 Then _rtcSetAt = DateTime.Now
                    Return ACK

                Case 1 ' I2C read: address, register, count
                    If L <> 3 Then Return BAD_LENGTH
                    Dim map As Byte() = I2CMap(p(0))
                    If map Is Nothing Then Return I2C_NO_ANSWER
                    If p(2) < 1 OrElse p(2) > 60 Then Return BAD_DATA_LENGTH
                    data = Slice(map, p(1), p(2))
                    Return ACK

                Case 2 ' SPI write: port, address, data (linear, no page wrap)
                    If L < 4 Then Return BAD_LENGTH
                    If p(0) <> 0 Then Return NOT_SUPPORTED
                    Dim address As Integer = Address24(p, 1)
                    If address + L - 4 > FlashSize Then Return BAD_ADDR
                    Array.Copy(p, 4, _flash, address, L - 4)
                    Return ACK

                Case 3 ' SPI read: port, address, count
                    If L <> 5 Then Return BAD_LENGTH
                    If p(0) <> 0 Then Return NOT_SUPPORTED
                    If p(4) < 1 OrElse p(4) > 59 Then Return BAD_DATA_LENGTH
                    Dim address As Integer = Address24(p, 1)
                    If address + p(4) > FlashSize Then Return BAD_ADDR
                    data = Slice(_flash, address, p(4))
                    Return ACK

                Case 4, 16 ' SPI sector erase; erase and wait while write is in progress
                    If L <> 2 Then Return BAD_LENGTH
                    If p(0) <> 0 Then Return NOT_SUPPORTED
                    If p(1) >= FlashSize \ SectorSize Then Return BAD_ADDR
                    EraseSector(p(1) * SectorSize)
                    Return ACK

                Case 6 ' FPGA write: control (bit1 = status bank), register, data
                    If L < 2 Then Return BAD_LENGTH
                    If Not _fpgaConfigured Then Return FPGA_NOT_CONFIGURED
                    Dim bank As Byte() = If((p(0) And 2) <> 0, _fpgaStatus, _fpgaConfig)
                    For i As Integer = 0 To L - 3
                        bank((p(1) + i) And &HFF) = p(2 + i)
                    Next
                    ' Config register 5 bit 0 starts the register test, whose result shows in status register 5 bit 0.
                    _fpgaStatus(5) = CByte((_fpgaStatus(5) And &HFE) Or (_fpgaConfig(5) And 1))
                    Return ACK

                Case 7 ' FPGA read: control, register, count (the program sends L = 5 with 3 payload bytes)
                    If L < 3 OrElse L > 5 Then Return BAD_LENGTH
                    If Not _fpgaConfigured Then Return FPGA_NOT_CONFIGURED
                    If p(2) < 1 OrElse p(2) > 60 Then Return BAD_DATA_LENGTH
                    data = Slice(If((p(0) And 2) <> 0, _fpgaStatus, _fpgaConfig), p(1), p(2))
                    Return ACK

                Case 8 ' FX3 register write
                    If L <> 2 Then Return BAD_LENGTH
                    Return WriteFx3(p(0), p(1))

                Case 9 ' FX3 register read
                    If L <> 1 Then Return BAD_LENGTH
                    Return ReadFx3(p(0), data)

                Case 10 ' UART write: 0, address 0, data to the board
                    If L < 4 Then Return BAD_LENGTH
                    If Address24(p, 1) <> 0 Then Return BAD_ADDR
                    _console.Receive(p, 4, L - 4)
                    Return ACK

                Case 11 ' UART read: exactly count bytes, what the board sent first, then 0x00
                    If L <> 5 Then Return BAD_LENGTH
                    If Address24(p, 1) <> 0 Then Return BAD_ADDR
                    If p(4) < 1 OrElse p(4) > 60 Then Return BAD_DATA_LENGTH
                    data = New Byte(p(4) - 1) {}
                    Dim received As Byte() = _console.Read(p(4))
                    Array.Copy(received, data, received.Length)
                    Return ACK

                Case 12 ' SDI write: 16-bit registers from the address on, each MSB first
                    If L < 4 Then Return BAD_LENGTH
                    Dim address As Integer = Address24(p, 1)
                    Dim count As Integer = (L - 4) \ 2
                    If address + count > SdiSize Then Return BAD_ADDR
                    For i As Integer = 0 To count - 1
                        _sdi(address + i) = CUShort((CInt(p(4 + 2 * i)) << 8) Or p(5 + 2 * i))
                    Next
                    Return ACK

                Case 13 ' SDI read: count bytes, each register LSB first
                    If L <> 5 Then Return BAD_LENGTH
                    If p(4) < 2 OrElse p(4) > 60 OrElse (p(4) And 1) <> 0 Then Return BAD_DATA_LENGTH
                    Dim address As Integer = Address24(p, 1)
                    If address + p(4) \ 2 > SdiSize Then Return BAD_ADDR
                    data = New Byte(p(4) - 1) {}
                    For i As Integer = 0 To p(4) \ 2 - 1
                        Dim value As UShort = 0
                        _sdi.TryGetValue(address + i, value)
                        data(2 * i) = CByte(value And &HFF)
                        data(2 * i + 1) = CByte(value >> 8)
                    Next
                    Return ACK

                Case 14 ' descriptor write
                    If L < 4 Then Return BAD_LENGTH
                    Dim address As Integer = Address24(p, 1)
                    If address + L - 4 > _descriptor.Length Then Return BAD_ADDR
                    Array.Copy(p, 4, _descriptor, address, L - 4)
                    Return ACK

                Case 15 ' descriptor read
                    If L <> 5 Then Return BAD_LENGTH
                    If p(4) < 1 OrElse p(4) > 60 Then Return BAD_DATA_LENGTH
                    Dim address As Integer = Address24(p, 1)
                    If address + p(4) > _descriptor.Length Then Return BAD_ADDR
                    data = Slice(_descriptor, address, p(4))
                    Return ACK
            End Select
            Return BAD_CMD_NUM
        End Function

        Private Sub EraseSector(start As Integer)
            For i As Integer = start To start + SectorSize - 1
                _flash(i) = &HFF
            Next
        End Sub

#End Region

#Region "FX3 registers"

        ' Firmware-computed registers: versions, video detection, line rate, the UART mirror and the RTC mirror.
        Private Shared Function IsReadOnly(register As Integer) As Boolean
            Return register <= 3 OrElse (register >= 5 AndAlso register <= &H18) OrElse (register >= &H1F AndAlso register <= &H21) OrElse
                   (register >= &H67 AndAlso register <= &H77) OrElse (register >= &H8A AndAlso register <= &H8F)
        End Function

        Private Function ReadFx3(register As Byte, ByRef data As Byte()) As Byte
            ' 0x9A-0xDF do not exist; 0xE0-0xFF are write-only command triggers.
            If register >= &H9A Then Return REG_ACCESS_NOT_SUPPORTED
            If register >= &H67 AndAlso register <= &H77 Then
                ' The last bytes the board sent on the UART.
                Dim recent As Byte() = _console.Recent
                Array.Clear(_fx3, &H68, 16)
                Array.Copy(recent, 0, _fx3, &H68, recent.Length)
                _fx3(&H67) = CByte(recent.Length)
            ElseIf register >= &H8A AndAlso register <= &H8F Then
                AdvanceRtc()
                _fx3(&H8A) = CByte(_rtc(0) And &H7F)
                _fx3(&H8B) = CByte(_rtc(1) And &H7F)
                _fx3(&H8C) = CByte(_rtc(2) And &H3F)
                _fx3(&H8D) = CByte(_rtc(4) And &H3F)
                _fx3(&H8E) = CByte(_rtc(5) And &H1F)
                _fx3(&H8F) = _rtc(6)
            End If
            data = New Byte() {_fx3(register)}
            Return ACK
        End Function

        Private Function WriteFx3(register As Byte, value As Byte) As Byte
            If register >= &HE0 Then Return RunCommand(register, value)
            If register >= &H9A OrElse IsReadOnly(register) Then Return REG_ACCESS_NOT_SUPPORTED
            _fx3(register) = value
            Return ACK
        End Function

        ' Registers 0xE0-0xFF are commands (enum FX3Command of the program, plus 0xFF = reset).
        Private Function RunCommand(register As Byte, value As Byte) As Byte
            Select Case register
                Case &HE1 ' save (1) or erase (0) the factory data
                    If value = 1 Then
                        Dim block(13) As Byte
                        WriteTag(block, "FAC")
                        Array.Copy(_fx3, &H60, block, 4, 4)
                        Array.Copy(_fx3, &H94, block, 8, 6)
                        EraseSector(FactoryBlock)
                        Array.Copy(block, 0, _flash, FactoryBlock, block.Length)
                    ElseIf value = 0 Then
                        EraseSector(FactoryBlock)
                    End If
                Case &HE2 ' current input 0-3
                    _currentInput = value
                Case &HEE ' swap the two PIP windows
                    For i As Integer = 0 To 7
                        Dim keep As Byte = _fx3(&H79 + i)
                        _fx3(&H79 + i) = _fx3(&H81 + i)
                        _fx3(&H81 + i) = keep
                    Next
                Case &HEF ' layout (ViewMode 0-8; 8 keeps the custom windows)
                    If value <= 8 Then SetLayout(value)
                Case &HF0 ' save (1) or erase (0) the configuration
                    If value = 1 Then
                        Dim block(23) As Byte
                        WriteTag(block, "CFG")
                        block(4) = _fx3(&H64)
                        block(5) = _fx3(&H65)
                        block(6) = _fx3(&H78)
                        Array.Copy(_fx3, &H79, block, 7, 16)
                        block(23) = _currentInput
                        EraseSector(ConfigBlock)
                        Array.Copy(block, 0, _flash, ConfigBlock, block.Length)
                    ElseIf value = 0 Then
                        EraseSector(ConfigBlock)
                    End If
                Case &HF9 ' analog input
                    _fx3(&H64) = value
                Case &HFF ' reset
                    If value = 1 Then _resetRequested = True
            End Select
            Return ACK
        End Function

        Private Shared Sub WriteTag(block As Byte(), tag As String)
            For i As Integer = 0 To 2
                block(i) = CByte(AscW(tag(i)))
            Next
            block(3) = 1
        End Sub

        ' PIP windows at 0x79-0x88: PIP0 top-left, PIP0 bottom-right, PIP1 top-left, PIP1 bottom-right, each as x LSB,
        ' x MSB, y LSB, y MSB.
        Private Sub SetLayout(layout As Byte)
            _fx3(&H78) = layout
            If layout >= Layouts.Length Then Return
            For i As Integer = 0 To 7
                _fx3(&H79 + 2 * i) = CByte(Layouts(layout)(i) And &HFF)
                _fx3(&H7A + 2 * i) = CByte(Layouts(layout)(i) >> 8)
            Next
        End Sub

#End Region

#Region "I2C devices"

        Private Function I2CMap(address As Byte) As Byte()
            If address = RtcAddress Then
                AdvanceRtc()
                Return _rtc
            End If
            Dim map As Byte() = Nothing
            If _i2c.TryGetValue(address, map) Then Return map
            Return Nothing
        End Function

        ' RTC at 0xDE (MCP7940N-style): 0 seconds (bit 7 = oscillator on), 1 minutes, 2 hours (24 h), 3 weekday,
        ' 4 day, 5 month, 6 year - 2000, all BCD. It keeps counting while the oscillator runs.
        Private Sub AdvanceRtc()
            If (_rtc(0) And &H80) = 0 Then
                _rtcSetAt = DateTime.Now
                Return
            End If
            Dim elapsed As Integer = CInt(Math.Floor((DateTime.Now - _rtcSetAt).TotalSeconds))
            If elapsed < 1 Then Return
            Dim time As DateTime
            Try
                time = New DateTime(2000 + FromBcd(_rtc(6)), FromBcd(_rtc(5) And &H1F), FromBcd(_rtc(4) And &H3F),
                                    FromBcd(_rtc(2) And &H3F), FromBcd(_rtc(1) And &H7F), FromBcd(_rtc(0) And &H7F))
            Catch ex As ArgumentOutOfRangeException
                Return
            End Try
            SetRtc(time.AddSeconds(elapsed))
            _rtcSetAt = _rtcSetAt.AddSeconds(elapsed)
        End Sub

        Private Sub SetRtc(time As DateTime)
            _rtc(0) = CByte((_rtc(0) And &H80) Or ToBcd(time.Second))
            _rtc(1) = ToBcd(time.Minute)
            _rtc(2) = CByte((_rtc(2) And &HC0) Or ToBcd(time.Hour))
            _rtc(3) = CByte((_rtc(3) And &HF8) Or (CInt(time.DayOfWeek) + 1))
            _rtc(4) = ToBcd(time.Day)
            _rtc(5) = CByte((_rtc(5) And &HC0) Or If(DateTime.IsLeapYear(time.Year), &H20, 0) Or ToBcd(time.Month))
            _rtc(6) = ToBcd(time.Year Mod 100)
        End Sub

        Private Shared Function ToBcd(value As Integer) As Byte
            Return CByte(((value \ 10) << 4) Or (value Mod 10))
        End Function

        Private Shared Function FromBcd(value As Integer) As Integer
            Return (value >> 4) * 10 + (value And &HF)
        End Function

#End Region

    End Class

End Namespace
