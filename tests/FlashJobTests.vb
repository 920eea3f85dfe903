Imports System.Windows.Forms

' The FX3, FPGA (and FPGA2) and EDID regions of the SPI flash, the whole flash, the SHA key, a blank
' device and the built image; the region rules (W25Q16 locations and sizes, the FPGA header) and the verify errors.
Public Class FlashJobTests

    ' The whole flash, saved once with its Save button; the regions the tests put back are taken from it.
    Private Shared Flash As Byte()

    ''' <summary>Clicks button with file queued for its dialog; the texts of the message boxes it showed.</summary>
    Private Shared Function Run(button As Button, Optional file As String = Nothing) As List(Of String)
        If file IsNot Nothing Then App.Files.Enqueue(file)
        App.Click(button)
        App.Files.Clear()
        Return App.Messages.ToList()
    End Function

    Private Shared Function Seconds(message As String, what As String) As Double
        Dim m = Text.RegularExpressions.Regex.Match(message, "^" & what & " in ([\d.,]+) seconds!$")
        Assert.True(m.Success, message)
        Return Double.Parse(m.Groups(1).Value)
    End Function

    ''' <summary>One flash byte as the Get button of the flash group shows it.</summary>
    Private Shared Function FlashByte(address As Integer) As Byte
        Return Convert.ToByte(RegisterJobTests.FlashByte(App.Form, address.ToString("X")), 16)
    End Function

    Private Shared Function FlashBytes(address As Integer, count As Integer) As Byte()
        Return Enumerable.Range(address, count).Select(AddressOf FlashByte).ToArray()
    End Function

    Private Shared Sub SetFlashByte(address As Integer, value As Byte)
        RegisterJobTests.SetFlashByte(App.Form, address.ToString("X"), value.ToString("X2"))
    End Sub

    ''' <summary>Bytes below 0x80 (the program finds the end of its files through a text decoder).</summary>
    Private Shared Function Data(length As Integer, seed As Integer) As Byte()
        Return Enumerable.Range(0, length).Select(Function(i) CByte((i * 7 + seed * 13 + i \ 251) And &H7F)).ToArray()
    End Function

    Private Shared Function Trimmed(d As Byte()) As Byte()
        Dim n = d.Length
        While n > 0 AndAlso d(n - 1) = &HFF
            n -= 1
        End While
        Return d.Take(n).ToArray()
    End Function

    ''' <summary>The whole flash as the Save EEPROM button writes it.</summary>
    Private Shared Function SavedFlash() As Byte()
        If Flash Is Nothing Then
            Dim file = App.TempFile("fj-flash.bin")
            Assert.Equal({"FPGGA EEPROM Save to file!"}, Run(App.Form.bntSaveEEPROMToBin, file))
            Flash = IO.File.ReadAllBytes(file)
        End If
        Return Flash
    End Function

    ''' <summary>A region of the saved flash (W25Q16 addresses) without its erased tail.</summary>
    Private Shared Function Saved(address As Integer, length As Integer) As Byte()
        Return Trimmed(SavedFlash().Skip(address).Take(length).ToArray())
    End Function

    ''' <summary>The saved FPGA bitstream: the length its header gives, 256 bytes past the header.</summary>
    Private Shared Function SavedBitstream() As Byte()
        Return SavedFlash().Skip(&H30100).Take(BitConverter.ToInt32(SavedFlash(), &H30000)).ToArray()
    End Function

    Private Shared Sub ProgramAndVerifyFpga(file As String)
        Dim f = App.Form
        Seconds(Assert.Single(Run(f.btnSPIFPGAProgram, file)), "FPGA bitstream Programmed")
        Seconds(Assert.Single(Run(f.btnSPIFPGAVerify, file)), "FPGA bitstream Verified")
    End Sub

    ''' <summary>Programs the saved FPGA bitstream back, then the FPGA2 region (which the FPGA region overlaps).</summary>
    Private Shared Sub RestoreFpga()
        ProgramAndVerifyFpga(App.TempFile("fj-fpga.bin", SavedBitstream()))
        Dim fpga2 = Saved(&H100000, &HC0000)
        App.Click(App.Form.cbxAddressOffset)
        Try
            ProgramAndVerifyFpga(App.TempFile("fj-fpga2.bin", fpga2))
        Finally
            App.Click(App.Form.cbxAddressOffset)
        End Try
        ' FPGA2 has no header: its data starts at the region.
        Assert.Equal(fpga2.Take(8), FlashBytes(&H100000, 8))
    End Sub

    <Fact>
    Public Sub Fx3RegionProgramVerifyDumpErase()
        Dim f = App.Connected()
        Dim dump = App.TempFile("fj-fx3-dump.img")
        Assert.Equal({"FX3 firmware read from EEPROM!"}, Run(f.btnSPIFlashDump, dump))
        Dim d = IO.File.ReadAllBytes(dump)
        ' W25Q16: the FX3 region is sectors 0-2 from address 0.
        Assert.Equal(&H30000, d.Length)
        Assert.Equal(FlashBytes(0, 8), d.Take(8))
        Dim firmware = Trimmed(d)
        Dim marked = App.TempFile("fj-fx3-marked.img", firmware.Concat({&H5A, &H25}).ToArray())
        Try
            Seconds(Assert.Single(Run(f.btnSPIFlashProgram, marked)), "FX3 bitstream Programmed")
            Assert.Equal({"FX3 firmware Verified!"}, Run(f.btnSPIFlashVerify, marked))
            Assert.Equal(&H25, FlashByte(firmware.Length + 1))
            Assert.Equal({"FX3 Firmware Erased from EEPROM!"}, Run(f.btnSPIErase))
            Assert.Equal(&HFF, FlashByte(0))
        Finally
            Run(f.btnSPIFlashProgram, App.TempFile("fj-fx3.img", firmware))
        End Try
        Assert.Equal({"FX3 firmware Verified!"}, Run(f.btnSPIFlashVerify, App.TempFile("fj-fx3.img", firmware)))
        Assert.Equal(&HFF, FlashByte(firmware.Length + 1))
    End Sub

    <Fact>
    Public Sub FpgaRegionProgramVerifyDumpErase()
        Dim f = App.Connected()
        SavedFlash()
        Dim b = Data(&H1A5, 1)
        Dim file = App.TempFile("fj-fpga-new.bin", b)
        Try
            ProgramAndVerifyFpga(file)
            ' The header: the length little-endian, a checksum that makes the five bytes sum to 0 mod 256, zeros;
            ' the bitstream 256 bytes on.
            Assert.Equal(New Byte() {&HA5, 1, 0, 0, &H5A, 0}, FlashBytes(&H30000, 6))
            Assert.Equal(b.Take(4), FlashBytes(&H30100, 4))
            ' W25Q16: the dump is 0x155CC0 bytes from 0x30100, past the header.
            Dim dump = App.TempFile("fj-fpga-dump.bin")
            Assert.Equal({"FPGA bitstream Read!"}, Run(f.btnSPIFPGADump, dump))
            Dim d = IO.File.ReadAllBytes(dump)
            Assert.Equal(&H155CC0, d.Length)
            Assert.Equal(b, d.Take(b.Length))
            Assert.Equal({"FPGA bitstream Erased!"}, Run(f.btnSPIFPGAEDIDErase))
            Assert.Equal(&HFF, FlashByte(&H30000))
        Finally
            RestoreFpga()
        End Try
    End Sub

    <Fact>
    Public Sub EdidRegionProgramVerifyDumpErase()
        Dim f = App.Connected()
        Dim dump = App.TempFile("fj-edid-dump.bin")
        Assert.Equal({"Edid Read!"}, Run(f.btnDumpEDID, dump))
        Dim edid = IO.File.ReadAllBytes(dump)
        ' W25Q16: 256 bytes at 0x1E0000.
        Assert.Equal(256, edid.Length)
        Assert.Equal(FlashBytes(&H1E0000, 8), edid.Take(8))
        Dim changed = edid.ToArray()
        changed(&H10) = &H2A
        Dim file = App.TempFile("fj-edid-new.bin", changed)
        Try
            Assert.Equal({"EDID Programmed!"}, Run(f.btnProgramEDID, file))
            Assert.Equal({"EDID Verified!"}, Run(f.btnVerifyEDID, file))
            Assert.Equal(&H2A, FlashByte(&H1E0010))
            Assert.Equal({"EDID Erased!"}, Run(f.btnEraseEDID))
            Assert.Equal(&HFF, FlashByte(&H1E0000))
        Finally
            Run(f.btnProgramEDID, dump)
        End Try
        Assert.Equal({"EDID Verified!"}, Run(f.btnVerifyEDID, dump))
    End Sub

    <Fact>
    Public Sub WholeFlashSaveAndProgram()
        Dim f = App.Connected()
        Dim s = SavedFlash()
        ' 2 MB for SHARE2 (product 15).
        Assert.Equal(&H200000, s.Length)
        For Each address In {0, &H30000, &H30100, &H1E0000, &H1FFFF8}
            Assert.Equal(FlashBytes(address, 8), s.Skip(address).Take(8))
        Next
        ' The first MB again (its erased tail left out), with the last byte of the FX3 region (erased) changed.
        Dim image = Saved(0, &H100000)
        Assert.Equal(&HFF, image(&H2FFFF))
        image(&H2FFFF) = &H5A
        Try
            Dim time = Seconds(Assert.Single(Run(f.bntProgramEEPROMFromBin, App.TempFile("fj-flash-1m.bin", image))), "FPGA bitstream Programmed")
            ' The erase alone takes 16 x 3 s.
            Assert.InRange(time, 48, 3600)
            Assert.Equal(&H5A, FlashByte(&H2FFFF))
            Assert.Equal(s.Skip(&H30100).Take(4), FlashBytes(&H30100, 4))
        Finally
            ' The FX3 region as it was.
            Run(f.btnSPIFlashProgram, App.TempFile("fj-fx3-saved.img", Saved(0, &H30000)))
        End Try
        Assert.Equal(&HFF, FlashByte(&H2FFFF))
    End Sub

    <Fact>
    Public Sub ShaKeyProgramAndVerify()
        Dim f = App.Connected()
        RegisterJobTests.SetFpga(f, "01", "5A")
        Assert.Empty(Run(f.btnProgramSHA))
        ' The key sequence ends in a reset of the module, whose FPGA starts again from the flash.
        Assert.Equal("00", RegisterJobTests.GetFpga(f, "01"))
        Assert.Equal({"SHA OK!"}, Run(f.btnVerifySHA))
        App.Connected()
    End Sub

    <Fact>
    Public Sub ShaStepsReportAnUnconfiguredFpga()
        Dim f = App.Connected()
        ' A wrong header checksum: after a reset the FPGA is not configured. (The byte set writes a 0 after it.)
        Dim checksum = FlashByte(&H30004)
        Assert.Equal(0, FlashByte(&H30005))
        SetFlashByte(&H30004, CByte(checksum Xor &HFF))
        App.Click(f.btnResetFX3)
        Try
            Dim notConfigured = "USB3 device return: The FPGA does not appear to be configured!"
            Assert.Equal({notConfigured}, Run(f.btnVerifySHA))
            Assert.Equal({notConfigured}, Run(f.btnProgramSHA))
        Finally
            SetFlashByte(&H30004, checksum)
            App.Click(f.btnResetFX3)
        End Try
        Assert.Equal({"SHA OK!"}, Run(f.btnVerifySHA))
        App.Connected()
    End Sub

    ''' <summary>Verifies the 4 flash bytes at address, then the same with the third changed.</summary>
    Private Shared Sub VerifyFourBytes(button As Button, address As Integer, verified As String)
        Dim d = FlashBytes(address, 4)
        Assert.StartsWith(verified, Assert.Single(Run(button, App.TempFile("fj-same.bin", d))))
        Dim flash = d(2)
        d(2) = CByte(d(2) Xor &H21)
        Assert.Equal({String.Format("Error at Address 0x{0:X6}: Data from EEPROM 0x{1:X2} != Data from File 0x{2:X2}", address + 2, flash, d(2))},
                     Run(button, App.TempFile("fj-changed.bin", d)))
    End Sub

    <Fact>
    Public Sub VerifyFailsOnAChangedByteOrATooBigFile()
        Dim f = App.Connected()
        ' W25Q16 locations: FX3 from 0, FPGA past its 256-byte header, FPGA2 (no header) and EDID.
        VerifyFourBytes(f.btnSPIFlashVerify, 0, "FX3 firmware Verified!")
        VerifyFourBytes(f.btnSPIFPGAVerify, &H30100, "FPGA bitstream Verified in ")
        App.Click(f.cbxAddressOffset)
        Try
            VerifyFourBytes(f.btnSPIFPGAVerify, &H100000, "FPGA bitstream Verified in ")
        Finally
            App.Click(f.cbxAddressOffset)
        End Try
        VerifyFourBytes(f.btnVerifyEDID, &H1E0000, "EDID Verified!")
        ' A file one byte longer than the region.
        Dim tooBig = "The binary file is too big compare to SPI location!"
        Assert.Equal({tooBig}, Run(f.btnSPIFlashVerify, App.TempFile("fj-big.img", New Byte(&H30000) {})))
        Assert.Equal({tooBig}, Run(f.btnVerifyEDID, App.TempFile("fj-big.bin", New Byte(&H100) {})))
    End Sub

    Private Shared Function Texts(boxes As TextBox()) As String()
        Return boxes.Select(Function(t) App.Ui(Function() t.Text)).ToArray()
    End Function

    Private Shared Sub Type(boxes As TextBox(), texts As String())
        For i = 0 To boxes.Length - 1
            Dim t = boxes(i), text = texts(i)
            App.Ui(Sub() t.Text = text)
        Next
    End Sub

    <Fact>
    Public Sub ProgramBlankDevice()
        Dim f = App.Connected()
        Dim files = {App.TempFile("fj-blank-fx3.img", Saved(0, &H30000)), App.TempFile("fj-blank-fpga.bin", SavedBitstream()),
                     App.TempFile("fj-blank-edid.bin", SavedFlash().Skip(&H1E0000).Take(256).ToArray())}
        Dim boxes = {f.txtFX3Firmware, f.txtFPGABitstream, f.txtEDIDBin}
        Dim before = Texts(boxes)
        Try
            Dim browse = {f.btnBrowseFX3, f.btnFPGABrowse, f.btnEDIDBrowse}
            For i = 0 To 2
                Run(browse(i), files(i))
            Next
            Assert.Equal(files, Texts(boxes))
            Assert.Equal(files, {USB3Debugger.My.Settings.EEPROMFX3, USB3Debugger.My.Settings.EEPROMFPGA, USB3Debugger.My.Settings.EEPROMEDID})
            ' A blank flash under a running firmware (as once loaded into RAM): the three regions erased. Programming
            ' ends in resets, from which the module comes back only if it boots from the new flash.
            Run(f.btnSPIErase)
            Run(f.btnSPIFPGAEDIDErase)
            Run(f.btnEraseEDID)
            Assert.Equal({"Dongle Programmed!"}, Run(f.btnProgramBlank))
            App.Connected()
            Assert.Equal(SavedFlash().Take(4), FlashBytes(0, 4))
            Assert.Equal(SavedFlash().Skip(&H30000).Take(6), FlashBytes(&H30000, 6))
            Assert.Equal(SavedFlash().Skip(&H1E0000).Take(4), FlashBytes(&H1E0000, 4))
        Finally
            Type(boxes, before)
        End Try
        RestoreFpga()
    End Sub

    <Fact>
    Public Sub BuildImageFromTheThreeFiles()
        Dim f = App.Connected()
        Dim fx3 = Data(&H40, 2), bitstream = Data(&H1A5, 3), edid = Data(256, 4)
        Dim boxes = {f.txtFX3Firmware, f.txtFPGABitstream, f.txtEDIDBin}
        Dim before = Texts(boxes)
        Dim files = {App.TempFile("fj-img-fx3.img", fx3), App.TempFile("fj-img-fpga.bin"), App.TempFile("fj-img-edid.bin", edid)}
        Try
            Type(boxes, files)
            Assert.Equal({"FPGA file does not exist!"}, Run(f.btnBuildIMG))
            IO.File.WriteAllBytes(files(1), bitstream)
            Dim image = App.TempFile("fj-built.img")
            Assert.Empty(Run(f.btnBuildIMG, image))
            Dim b = IO.File.ReadAllBytes(image)
            ' 0xFF fill, the FX3 file at 0, the FPGA header and bitstream and the EDID at their W25Q16 addresses.
            Assert.Equal(fx3, b.Take(&H40))
            Assert.Equal(&HFF, b(&H40))
            Assert.Equal(New Byte() {&HA5, 1, 0, 0, &H5A, 0}, b.Skip(&H30000).Take(6))
            Assert.Equal(&HFF, b(&H30038))
            Assert.Equal(bitstream, b.Skip(&H30100).Take(&H1A5))
            Assert.Equal(&HFF, b(&HFFFFF))
            Assert.Equal(edid, b.Skip(&H1E0000).Take(256))
        Finally
            Type(boxes, before)
        End Try
    End Sub
End Class
