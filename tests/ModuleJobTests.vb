Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>
''' Reset and bootloader, video mixer, factory settings, clock, streamer application,
''' module system, input selection and LAN test, product conversion.
''' </summary>
Public Class ModuleJobTests

    <Fact>
    Public Sub ResetFX3AndResetLoop()
        Dim f = App.Connected()
        RegisterJobTests.SetFX3(f, "19", "5A")
        Assert.Equal("5A", RegisterJobTests.GetFX3(f, "19"))
        App.Click(f.btnResetFX3)
        Assert.Equal("2997-0F SYRILIA SHARE2", App.Ui(Function() f.lblVendorPRoductID.Text))
        Assert.Equal("00", RegisterJobTests.GetFX3(f, "19"))

        ' With the loop box checked, Timer2 resets the FX3 on its tick.
        RegisterJobTests.SetFX3(f, "19", "5A")
        App.Click(f.cbxResetLoop)
        Try
            Assert.True(WaitFor(Function() RegisterJobTests.GetFX3(f, "19") = "00"), "the reset loop did not reset")
        Finally
            App.Click(f.cbxResetLoop)
        End Try
        App.Connected()
    End Sub

    <Fact>
    Public Sub PutInBootloaderThenBootFirmwareFromTheTree()
        Dim f = App.Connected()
        ' The module's firmware image, read from the start of the flash: header, sections (length in
        ' words, address, data) up to the empty one with the entry address, then the checksum.
        Dim image As New List(Of Byte)(ReadFlash(f, 0, 4))
        Do
            Dim section = ReadFlash(f, image.Count, 8)
            image.AddRange(section)
            If BitConverter.ToInt32(section, 0) = 0 Then Exit Do
            image.AddRange(ReadFlash(f, image.Count, BitConverter.ToInt32(section, 0) * 4))
        Loop
        image.AddRange(ReadFlash(f, image.Count, 4))
        Dim file = App.TempFile("module-firmware.img", image.ToArray())

        App.Click(f.btnPutInBootloader)
        Assert.Equal("Not connected!", App.Ui(Function() f.lblVendorPRoductID.Text), ignoreCase:=True)
        ' The user waits until the form's timer has listed the device tree anew, brings the boot tab forward and selects
        ' the bootloader in the tree (a selection made before that listing is cleared by it).
        BootJobTests.InBootloader()
        BootJobTests.SelectDevice()
        Assert.Contains("ProductID=""00F3""", App.Ui(Function() f.DescText.Text))

        ' The firmware runs from RAM and is then programmed back into the flash over HID.
        App.Files.Enqueue(file)
        App.Click(f.btnProgramRAMImage)
        Assert.Equal("Programming Succeeded", App.Ui(Function() f.lblBootProgress.Text))
        Assert.Equal(0, App.Ui(Function() f.TreeView1.Nodes.Count))
        ' Timer1 sees the module again and enables Connect.
        Assert.True(WaitFor(Function() App.Ui(Function() f.btnConnect.Enabled)), "Connect stays disabled")
        App.Connected()
        App.Files.Enqueue(file)
        App.Click(f.btnSPIFlashProgram)
        Assert.StartsWith("FX3 bitstream Programmed in", App.Messages.Single())
        Assert.Equal(image, ReadFlash(f, 0, image.Count))
        App.Click(f.btnResetFX3)
        Assert.Equal("2997-0F SYRILIA SHARE2", App.Ui(Function() f.lblVendorPRoductID.Text))
    End Sub

    <Fact>
    Public Sub VideoMixerLayoutSwapSaveAndErase()
        Dim f = App.Connected()
        App.Click(f.btnSideBySide)
        Assert.Equal("02", RegisterJobTests.GetFX3(f, "78"))
        Assert.True(WaitFor(Function() App.Ui(Function() f.lbyTopPip0.Text & " " & f.lbxTopPip1.Text) = "270 960"), "the side by side windows are not shown")
        App.Click(f.btnSwap)
        Assert.True(WaitFor(Function() App.Ui(Function() f.lbxTopPip0.Text & " " & f.lbxTopPip1.Text) = "960 0"), "the windows were not swapped")

        ' A saved layout comes back after a reset; an erased one gives way to the default layout 7.
        App.Click(f.btnSaveConfig)
        App.Click(f.btnResetFX3)
        Assert.Equal("02", RegisterJobTests.GetFX3(f, "78"))
        Assert.Equal("0", App.Ui(Function() f.lbxTopPip1.Text))
        App.Click(f.btnEraseConfig)
        App.Click(f.btnResetFX3)
        Assert.Equal("07", RegisterJobTests.GetFX3(f, "78"))
    End Sub

    <Fact>
    Public Sub FactoryMacSetAndErased()
        Dim f = App.Connected()
        Dim keep = App.Ui(Function() f.txtMacId.Text)
        Try
            App.Ui(Sub() f.txtMacId.Text = "ABC")
            App.Click(f.btnSetFactory)
            Assert.True(WaitFor(Function() App.Ui(Function() f.lblMacAddress.Text) = "70:B3:D5:0E:FA:BC"), "the MAC label did not change")
            Assert.Equal("BC", RegisterJobTests.FlashByte(f, "1D000D"))
            App.Click(f.btnEraseFactory)
            Assert.Equal("FF", RegisterJobTests.FlashByte(f, "1D0000"))
        Finally
            ' The module's own id 001 (serial number kept in its registers).
            App.Ui(Sub() f.txtMacId.Text = "001")
            App.Click(f.btnSetFactory)
            App.Ui(Sub() f.txtMacId.Text = keep)
        End Try
        Assert.True(WaitFor(Function() App.Ui(Function() f.lblMacAddress.Text) = "70:B3:D5:0E:F0:01"), "the MAC label did not come back")
        Assert.Equal("46", RegisterJobTests.FlashByte(f, "1D0000"))
    End Sub

    <Fact>
    Public Sub FactoryIdMustBeHexBelow4096()
        Dim f = App.Connected()
        Dim keep = App.Ui(Function() f.txtMacId.Text)
        Dim mac = RegisterJobTests.GetFX3(f, "99")
        Try
            App.Ui(Sub() f.txtMacId.Text = "XYZ")
            App.Click(f.btnSetFactory)
            Assert.Equal({"Error The register must be a valid hexadecimal string from 0x000 to 0xFFF"}, App.Messages)
            App.Ui(Sub() f.txtMacId.Text = "1000")
            App.Click(f.btnSetFactory)
            Assert.Equal({"Mac ID must be >= 0 and < 4096!"}, App.Messages)
        Finally
            App.Ui(Sub() f.txtMacId.Text = keep)
        End Try
        Assert.Equal(mac, RegisterJobTests.GetFX3(f, "99"))
    End Sub

    <Fact>
    Public Sub SetTimeWritesTheClock()
        Dim f = App.Connected()
        ' The clock is first stopped at 2099-01-01 00:00:00 by a raw I2C write to the RTC (0xDE).
        App.Ui(Sub() f.txtSendBytes.Text = "01 00 09 DE 00 00 00 00 01 01 01 99")
        App.Click(f.btnSend)
        Assert.Equal("99", RegisterJobTests.GetFX3(f, "8F"))
        Dim before = DateTime.Now
        App.Click(f.btnSetTime)
        Dim shown = String.Join(" ", {"8F", "8E", "8D", "8C", "8B"}.Select(Function(r) RegisterJobTests.GetFX3(f, r)))
        Dim after = DateTime.Now
        Assert.Contains(shown, {before.ToString("yy MM dd HH mm"), after.ToString("yy MM dd HH mm")})
        ' Bit 7 of the seconds starts the oscillator.
        Dim second = RegisterJobTests.GetFX3(f, "8A")
        Assert.True(WaitFor(Function() RegisterJobTests.GetFX3(f, "8A") <> second), "the clock does not run")
    End Sub

    <Fact>
    Public Sub ProgramAppFromUpdatePackage()
        Dim f = App.Connected()
        Dim ini = WritePackage("app.ini", "app-edid.bin")
        ' The program sets and clears bit 7 of the status register 4 around the transfer.
        Dim status = RegisterJobTests.GetFX3(f, "04")
        App.Files.Enqueue(ini)
        App.Click(f.btnProgramApp)
        Assert.Empty(App.Messages)
        Assert.Equal(status, RegisterJobTests.GetFX3(f, "04"))
        Dim listing = SerialConsole(f, "ls StreamerApp app-edid.bin StreamerApp.sh StreamerApp.conf")
        Assert.DoesNotContain("No such file", listing)
        For Each name In {"StreamerApp", "app-edid.bin", "StreamerApp.sh", "StreamerApp.conf"}
            Assert.Matches("(?m)^" & Regex.Escape(name) & "$", listing)
        Next
    End Sub

    <Fact>
    Public Sub ProgramAppReportsAMissingPackageFile()
        Dim f = App.Connected()
        Dim ini = WritePackage("broken.ini", "missing-edid.bin")
        IO.File.Delete(IO.Path.Combine(IO.Path.GetDirectoryName(ini), "missing-edid.bin"))
        Dim status = RegisterJobTests.GetFX3(f, "04")
        App.Files.Enqueue(ini)
        App.Click(f.btnProgramApp)
        Assert.Equal({"Selected file does not exist!"}, App.Messages)
        Assert.Equal(status, RegisterJobTests.GetFX3(f, "04"))
    End Sub

    <Fact>
    Public Sub FlashModuleSendsTheInstallScripts()
        Dim f = App.Connected()
        App.Click(f.btnFlashModule)
        Dim done = Assert.Single(App.Messages)
        Dim seconds = Regex.Match(done, "^Device flashed successfully in ([\d.]+) seconds\.")
        Assert.True(seconds.Success, done)
        ' Well before the 10 s fallback: the board said the install succeeded.
        Assert.True(Decimal.Parse(seconds.Groups(1).Value, Globalization.CultureInfo.InvariantCulture) < 10D, done)
        Assert.DoesNotContain("No such file", SerialConsole(f, "ls install_yocto.sh install_yocto_emmc.sh"))
    End Sub

    <Fact>
    Public Sub InputSelectionAndTestLan()
        Dim f = App.Connected()
        ' The selected input is kept with the saved configuration (byte 23 of the block at 0x1F0000).
        Dim saved As New List(Of String)
        For Each b In {f.btnInput4, f.btnInput3, f.btnInput2, f.btnInput1}
            App.Click(b)
            App.Click(f.btnSaveConfig)
            saved.Add(RegisterJobTests.FlashByte(f, "1F0017"))
        Next
        App.Click(f.btnEraseConfig)
        Assert.Equal({"03", "02", "01", "00"}, saved)
        Assert.Equal("FF", RegisterJobTests.FlashByte(f, "1F0000"))

        App.Click(f.btnTestLan)
        Assert.Equal({"Server pinged successfully."}, App.Messages)
    End Sub

    <Fact>
    Public Sub ConvertProductAndAutoProgram()
        Dim f = App.Connected()
        Assert.False(App.Ui(Function() f.btnCvrtHD.Enabled Or f.btnCvrt4k.Enabled))
        Try
            ' A 4K2USB3 first (device id 2 saved and reset), which may be converted.
            RegisterJobTests.SetFX3(f, "65", "02")
            App.Click(f.btnSaveConfig)
            App.Click(f.btnResetFX3)
            Assert.Equal("2997-04 GALVIRIX 4K2USB3", App.Ui(Function() f.lblVendorPRoductID.Text))
            Assert.True(WaitFor(Function() App.Ui(Function() f.btnCvrtHD.Enabled)), "the convert buttons stay disabled")
            App.Click(f.btnCvrtHD)
            Assert.Equal("2997-10 SYRILIA HD2USB3", App.Ui(Function() f.lblVendorPRoductID.Text))
            App.Click(f.btnCvrt4k)
            Assert.Equal("2997-04 GALVIRIX 4K2USB3", App.Ui(Function() f.lblVendorPRoductID.Text))

            ' Timer1 programs a 4K2USB3 into an HD2USB3 while the box is checked.
            App.Click(f.cbxAutoProgHD)
            Assert.True(WaitFor(Function() App.Ui(Function() f.rtbTerminal.Text).Contains("Device programmed to HD2USB3. Finished!"), 40), "no auto programming")
            Assert.Equal("2997-10 SYRILIA HD2USB3", App.Ui(Function() f.lblVendorPRoductID.Text))
        Finally
            If App.Ui(Function() f.cbxAutoProgHD.Checked) Then App.Click(f.cbxAutoProgHD)
            ' Back to SHARE2: no device id, no saved configuration.
            RegisterJobTests.SetFX3(f, "65", "00")
            App.Click(f.btnEraseConfig)
            App.Click(f.btnResetFX3)
        End Try
        App.Connected()
    End Sub

    Private Shared Function ReadFlash(f As USB3Debugger.FrmMain, address As Integer, count As Integer) As Byte()
        Return Enumerable.Range(address, count).Select(Function(a) Convert.ToByte(RegisterJobTests.FlashByte(f, a.ToString("X")), 16)).ToArray()
    End Function

    ''' <summary>Types a line into the serial console and returns the board's answer as the log shows it.</summary>
    Private Shared Function SerialConsole(f As USB3Debugger.FrmMain, line As String) As String
        App.Ui(Sub() f.txtSendBytes.Text = line)
        App.Click(f.btnSendSerial)
        ' Timer4 logs what the board sends, NUL padded, after what it sent before; the echo ends the line.
        Dim answer = ""
        Assert.True(WaitFor(Function()
                                Dim text = App.Log().Replace(ChrW(0), "")
                                Dim at = text.LastIndexOf(line & vbLf)
                                answer = If(at < 0, "", text.Substring(at + line.Length + 1))
                                Return answer.EndsWith("# ")
                            End Function), "the board did not answer " & line)
        Return answer
    End Function

    ''' <summary>An update package: the .ini and the application, EDID and script files it names.</summary>
    Private Shared Function WritePackage(ini As String, edid As String) As String
        App.TempFile("StreamerApp", Text.Encoding.ASCII.GetBytes("streamer application " & New String("x"c, 180)))
        App.TempFile(edid, Enumerable.Range(0, 256).Select(Function(i) CByte(i)).ToArray())
        App.TempFile("StreamerApp.sh", Text.Encoding.ASCII.GetBytes("#!/bin/sh" & vbCrLf & "/home/root/StreamerApp &" & vbCrLf))
        Return App.TempFile(ini, Text.Encoding.ASCII.GetBytes(String.Join(vbCrLf, {"[Update]", "HardwareType=SHARE2",
            "ApplicationFirmwareFile=StreamerApp", "EDIDFile=" & edid, "ScriptFile=StreamerApp.sh"})))
    End Function

    Private Shared Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 15) As Boolean
        Dim until = DateTime.Now.AddSeconds(seconds)
        Do
            If condition() Then Return True
            Thread.Sleep(200)
        Loop While DateTime.Now < until
        Return condition()
    End Function
End Class
