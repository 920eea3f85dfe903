Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Status polling and the console in the log, raw HID reports, the serial console, and
''' the register pages: FX3, FPGA, both HDMI receivers, SPI flash byte, SDI, descriptor and the
''' register exercise loop.
''' </summary>
Public Class RegisterJobTests

    <Fact>
    Public Sub StatusPollingFillsTheLabels()
        Dim f = App.Connected()
        ' Something from the board's console, whose last 16 characters the UART labels show.
        Type(f, f.txtSendBytes, "")
        App.Click(f.btnSendSerial)
        ' Versions; the two inputs with their frame rates (kept in hundredths: 6000 and 5000); EDID
        ' version, MAC and IP; mixer layout 7 (PIP 0 full screen, PIP 1 bottom right); the UART.
        Dim expected = String.Join(vbLf, "7.2", "5.2 (OK)", "1920x1080@60.00", "1280x720@50.00", "5",
                                   "70:B3:D5:0E:F0:01", "127.0.0.1", "0 0 1919 1079 1280 720 1919 1079", "@var-som-mx6:~# ")
        Dim shown = Function() String.Join(vbLf, f.lblFX3Version.Text, f.lblFPGAVersion.Text, f.lblVideoInputDetection.Text,
                                           f.lblVideoInputDetection2.Text, f.lblEDIDVersion.Text, f.lblMacAddress.Text, f.lblIpAddress.Text,
                                           String.Join(" ", {f.lbxTopPip0, f.lbyTopPip0, f.lbxBotPip0, f.lbyBotPip0,
                                                             f.lbxTopPip1, f.lbyTopPip1, f.lbxBotPip1, f.lbyBotPip1}.Select(Function(l) l.Text)),
                                           String.Concat({f.lblUart0, f.lblUart1, f.lblUart2, f.lblUart3, f.lblUart4, f.lblUart5,
                                                          f.lblUart6, f.lblUart7, f.lblUart8, f.lblUart9, f.lblUart10, f.lblUart11,
                                                          f.lblUart12, f.lblUart13, f.lblUart14, f.lblUart15}.Select(Function(l) l.Text)))
        WaitFor(Function() shown() = expected)
        Assert.Equal(expected, App.Ui(shown))
    End Sub

    <Fact>
    Public Sub StatusPollingShowsTheUsbErrorCounters()
        Dim f = App.Connected()
        ' Counters in FX3 register pairs, high byte first: PHY training errors 0x32/0x33, link errors 0 0x5E/0x5F.
        Dim registers = {"32", "33", "5E", "5F"}
        Try
            SetFX3(f, "32", "01")
            SetFX3(f, "33", "2C")
            SetFX3(f, "5E", "00")
            SetFX3(f, "5F", "07")
            Assert.True(WaitFor(Function() f.lbPhyTrainErrs.Text & " " & f.lbLink0.Text = "300 7"), "the counters are not shown")
        Finally
            For Each r In registers
                SetFX3(f, r, "00")
            Next
        End Try
        Assert.True(WaitFor(Function() f.lbPhyTrainErrs.Text & " " & f.lbLink0.Text = "0 0"), "the counters are not cleared")
    End Sub

    <Fact>
    Public Sub RawReportSentAndReplyReceived()
        Dim f = App.Connected()
        App.ClearLog()
        ' Send and Receive in one go, so that no timer tick asks the module anything in between.
        App.Ui(Sub()
                   f.txtSendBytes.Text = "21 09 01 00"
                   f.btnSend.PerformClick()
                   f.btnReceive.PerformClick()
               End Sub)
        Dim log = App.Log()
        Assert.Contains("[TX]: 21 09 01 00 00 00", log)
        ' The module echoes id and command; length 2, status ACK, then FX3 register 0: version 7.
        Assert.Contains("[RX]: 21  09  02  00  07  00 ", log)
    End Sub

    <Fact>
    Public Sub SerialConsoleCommandsAndControlCharacters()
        Dim f = App.Connected()
        App.ClearLog()
        Type(f, f.txtSendBytes, "uname -a")
        App.Click(f.btnSendSerial)
        Assert.True(WaitFor(Function() f.RichTextBox1.Text.Contains("Linux var-som-mx6")), "uname was not answered")

        ' Enter in the box sends it too.
        Type(f, f.txtSendBytes, "ls nothing.txt")
        App.Ui(Sub() GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.txtSendBytes, {New KeyEventArgs(Keys.Enter)}))
        Assert.True(WaitFor(Function() f.RichTextBox1.Text.Contains("ls: nothing.txt: No such file or directory")), "Enter did not send")

        App.Click(f.btnSTX)
        Assert.True(WaitFor(Function() f.RichTextBox1.Text.Contains("^B")), "STX was not sent")
        App.Click(f.btnETX)
        Assert.True(WaitFor(Function() f.RichTextBox1.Text.Contains("^C")), "ETX was not sent")
    End Sub

    <Fact>
    Public Sub FX3RegisterGetAndSet()
        Dim f = App.Connected()
        Assert.Equal("07", GetFX3(f, "0"))
        Dim before = GetFX3(f, "1C")
        SetFX3(f, "1C", "A5")
        Assert.Equal("A5", GetFX3(f, "1C"))
        SetFX3(f, "1C", before)
        Assert.Equal(before, GetFX3(f, "1C"))
    End Sub

    <Fact>
    Public Sub FpgaRegisterGetSetAndDump()
        Dim f = App.Connected()
        Dim before = GetFpga(f, "20")
        SetFpga(f, "20", "3C")
        Assert.Equal("3C", GetFpga(f, "20"))
        SetFpga(f, "20", before)

        ' The status bank: version 5.2 in register 0, the fixed AB in register 3.
        Dim dump = IO.Path.Combine(Application.StartupPath, "myarray.txt")
        If IO.File.Exists(dump) Then IO.File.Delete(dump)
        App.Ui(Sub() f.rbtnStatus.Checked = True)
        Try
            Assert.Equal("52", GetFpga(f, "0"))
            Assert.Equal("AB", GetFpga(f, "3"))
            Type(f, f.txtFPGARegister, "0")
            App.Click(f.btnDumpFpgaRegisters)
        Finally
            App.Ui(Sub() f.rbtnConfig.Checked = True)
        End Try
        Assert.Empty(App.Messages)
        Dim lines = IO.File.ReadAllLines(dump)
        IO.File.Delete(dump)
        Assert.Equal(257, lines.Length)
        Assert.Equal({"00 : 52", "01 : C9", "02 : 05", "03 : AB", "04 : 01"}, lines.Take(5).ToArray())
        Assert.Equal("10 : 7B", lines(16))
        Assert.Equal(before, GetFpga(f, "20"))
    End Sub

    <Fact>
    Public Sub HdmiReceiver1GetSetDumpAndEdid()
        Dim f = App.Connected()
        ' IO map (index 0): the chip revision.
        App.Ui(Sub() f.cbxHDMIRxMap.SelectedIndex = 0)
        Assert.Equal("20", GetRx(f, "EA"))
        ' HDMI map (index 6): the 1920x1080 input, width in 0x07/0x08, height in 0x09/0x0A.
        App.Ui(Sub() f.cbxHDMIRxMap.SelectedIndex = 6)
        SetRx(f, "50", "6B")
        Assert.Equal("6B", GetRx(f, "50"))
        SetRx(f, "50", "00")

        Dim dump = IO.Path.Combine(Application.StartupPath, "myarray.txt")
        If IO.File.Exists(dump) Then IO.File.Delete(dump)
        App.Click(f.btnDumpRegisters)
        Dim lines = IO.File.ReadAllLines(dump)
        IO.File.Delete(dump)
        Assert.Equal({"07 : A7", "08 : 80", "09 : 04", "0A : 38"}, lines.Skip(7).Take(4).ToArray())
        Assert.Equal("50 : 00", lines(&H50))
        Assert.Equal("27 : CA", lines(&H27))

        Dim edid = App.TempFile("edid.bin")
        App.Files.Enqueue(edid)
        App.Click(f.btnSaveEDID)
        Dim bytes = IO.File.ReadAllBytes(edid)
        Assert.Equal(256, bytes.Length)
        Assert.Equal(New Byte() {0, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, 0}, bytes.Take(8).ToArray())
        ' The base block, then a CEA extension (tag 02); each block sums to 0 modulo 256.
        Assert.Equal(2, bytes(128))
        Assert.Equal({0, 0}, {bytes.Take(128).Sum(Function(b) CInt(b)) Mod 256, bytes.Skip(128).Sum(Function(b) CInt(b)) Mod 256})
    End Sub

    <Fact>
    Public Sub HdmiReceiver2GetAndSet()
        Dim f = App.Connected()
        ' HDMI map (index 6) of the second receiver sees 1280x720.
        App.Ui(Sub() f.cbxHDMIRxMap2.SelectedIndex = 6)
        Assert.Equal("A5", GetRx2(f, "7"))
        Assert.Equal("00", GetRx2(f, "8"))
        ' SDP map (index 8), a map only the second receiver has.
        App.Ui(Sub() f.cbxHDMIRxMap2.SelectedIndex = 8)
        Dim before = GetRx2(f, "10")
        SetRx2(f, "10", "33")
        Assert.Equal("33", GetRx2(f, "10"))
        ' The SDP IO map (index 9) is another device.
        App.Ui(Sub() f.cbxHDMIRxMap2.SelectedIndex = 9)
        Assert.Equal("00", GetRx2(f, "10"))
        App.Ui(Sub() f.cbxHDMIRxMap2.SelectedIndex = 8)
        SetRx2(f, "10", before)
        Assert.Equal(before, GetRx2(f, "10"))
    End Sub

    <Fact>
    Public Sub FlashByteGetAndSet()
        Dim f = App.Connected()
        ' A byte of the FPGA header's zero padding (0x30010), followed by another zero.
        Dim before = FlashByte(f, "30010")
        SetFlashByte(f, "30010", "C3")
        Type(f, f.txtFlashValue, "")
        Assert.Equal("C3", FlashByte(f, "30010"))
        SetFlashByte(f, "30010", before)
        Assert.Equal(before, FlashByte(f, "30010"))
        ' A read past the end of the 2 MiB flash, and an empty address, are reported; the box keeps its value.
        Assert.Equal(before, FlashByte(f, "200000"))
        Assert.Contains("Bad Address", Assert.Single(App.Messages))
        Assert.Equal(before, FlashByte(f, ""))
        Assert.Single(App.Messages)
        Type(f, f.txtFlashAddress, "0")
    End Sub

    <Fact>
    Public Sub SdiRegisterGetAndSet()
        Dim f = App.Connected()
        Type(f, f.txtSdiAddress, "123")
        Type(f, f.txtSdiValue, "1234")
        App.Click(f.btnSetSdiValue)
        Type(f, f.txtSdiValue, "")
        App.Click(f.btnGetSdiValue)
        Assert.Equal("1234", App.Ui(Function() f.txtSdiValue.Text))
        ' A value above 7FFF.
        Type(f, f.txtSdiValue, "ABCD")
        App.Click(f.btnSetSdiValue)
        App.Click(f.btnGetSdiValue)
        Assert.Equal("ABCD", App.Ui(Function() f.txtSdiValue.Text))
        Type(f, f.txtSdiAddress, "124")
        App.Click(f.btnGetSdiValue)
        Assert.Equal("0000", App.Ui(Function() f.txtSdiValue.Text))
        Type(f, f.txtSdiAddress, "123")
        Type(f, f.txtSdiValue, "0")
        App.Click(f.btnSetSdiValue)
        Type(f, f.txtSdiAddress, "0")
    End Sub

    <Fact>
    Public Sub DescriptorGetAndSet()
        Dim f = App.Connected()
        App.Click(f.btnGetDescriptor)
        Dim before = App.Ui(Function() f.txtDescriptor.Text).TrimEnd(ChrW(0))
        ' Writing the text back restores it only if it covers the 9 bytes written here.
        Assert.True(before.Length >= 9, before)
        Type(f, f.txtDescriptor, "Grabber 1")
        App.Click(f.btnSetDescriptor)
        Type(f, f.txtDescriptor, "")
        App.Click(f.btnGetDescriptor)
        Assert.StartsWith("Grabber 1", App.Ui(Function() f.txtDescriptor.Text))
        Type(f, f.txtDescriptor, before)
        App.Click(f.btnSetDescriptor)
        App.Click(f.btnGetDescriptor)
        Assert.Equal(before, App.Ui(Function() f.txtDescriptor.Text).TrimEnd(ChrW(0)))
        Assert.Empty(App.Messages)
    End Sub

    <Fact>
    Public Sub RegisterExerciseStartAndStop()
        Dim f = App.Connected()
        Try
            ' The FPGA reports its register test done after the first cycle: 1 hit in 1 cycle.
            Assert.Equal("1 1", Exercise(f))
            ' With the FPGA header's checksum spoilt the FPGA stays unconfigured after a reset, so
            ' no cycle hits and only Stop ends the loop.
            Dim checksum = FlashByte(f, "30004")
            SetFlashByte(f, "30004", (CByte("&H" & checksum) Xor &HFF).ToString("X2"))
            App.Click(f.btnResetFX3)
            Try
                Assert.Equal("FF", GetFX3(f, "3"))
                Assert.Equal("0 1", Exercise(f))
                ' Meanwhile the module refuses FPGA registers with its error 12.
                Assert.Equal("", GetFpga(f, "5"))
                Assert.Equal({"USB3 device return: The FPGA does not appear to be configured!"}, App.Messages)
            Finally
                SetFlashByte(f, "30004", checksum)
                Type(f, f.txtFlashAddress, "0")
                App.Click(f.btnResetFX3)
            End Try
            Assert.Equal("52", GetFX3(f, "3"))
        Finally
            ' The loop turns the program's log off and leaves it so; later tests read the log.
            App.Ui(Sub() GetType(USB3Debugger.FrmMain).GetField("EnableLog", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, True))
        End Try
    End Sub

    ' Starts the loop with Button1 and stops it with Button2 at its first pause between cycles
    ' (the loop takes clicks only there, through DoEvents); gives the hits and cycles it shows.
    Private Shared Function Exercise(f As USB3Debugger.FrmMain) As String
        Dim run = Tasks.Task.Run(Sub() App.Click(f.Button1))
        Dim stopped = False
        Dim until = DateTime.Now.AddSeconds(30)
        While Not stopped AndAlso DateTime.Now < until
            stopped = App.Ui(Function()
                                 If f.Button1.Enabled OrElse Not f.Button2.Enabled Then Return False
                                 f.Button2.PerformClick()
                                 Return True
                             End Function)
            If Not stopped Then Thread.Sleep(100)
        End While
        Assert.True(stopped, "the loop did not start")
        Assert.True(run.Wait(30000), "the loop did not stop")
        Assert.True(App.Ui(Function() f.Button1.Enabled AndAlso Not f.Button2.Enabled))
        Return App.Ui(Function() f.TextBox1.Text & " " & f.TextBox2.Text)
    End Function

#Region "Helpers"

    Friend Shared Sub Type(f As USB3Debugger.FrmMain, box As TextBox, text As String)
        App.Ui(Sub() box.Text = text)
    End Sub

    Friend Shared Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 10) As Boolean
        Dim until = DateTime.Now.AddSeconds(seconds)
        Do
            If App.Ui(condition) Then Return True
            Thread.Sleep(100)
        Loop While DateTime.Now < until
        Return False
    End Function

    Friend Shared Function FlashByte(f As USB3Debugger.FrmMain, address As String) As String
        Type(f, f.txtFlashAddress, address)
        App.Click(f.btnGetFlashValue)
        ' Program entire flash reads this box as a decimal number.
        Type(f, f.txtFlashAddress, "0")
        Return App.Ui(Function() f.txtFlashValue.Text)
    End Function

    Friend Shared Sub SetFlashByte(f As USB3Debugger.FrmMain, address As String, value As String)
        Type(f, f.txtFlashAddress, address)
        Type(f, f.txtFlashValue, value)
        App.Click(f.btnSetFlashValue)
        Type(f, f.txtFlashAddress, "0")
    End Sub

    Friend Shared Function GetFX3(f As USB3Debugger.FrmMain, register As String) As String
        Type(f, f.txtFX3Register, register)
        App.Click(f.btnGetFX3Register)
        Return App.Ui(Function() f.txtFX3RegisterValue.Text)
    End Function

    Friend Shared Sub SetFX3(f As USB3Debugger.FrmMain, register As String, value As String)
        Type(f, f.txtFX3Register, register)
        Type(f, f.txtFX3RegisterValue, value)
        App.Click(f.btnSetFX3Register)
    End Sub

    Friend Shared Function GetFpga(f As USB3Debugger.FrmMain, register As String) As String
        Type(f, f.txtFPGARegister, register)
        App.Click(f.btnGetFPGA)
        Return App.Ui(Function() f.txtFPGAValue.Text)
    End Function

    Friend Shared Sub SetFpga(f As USB3Debugger.FrmMain, register As String, value As String)
        Type(f, f.txtFPGARegister, register)
        Type(f, f.txtFPGAValue, value)
        App.Click(f.btnSetFPGA)
    End Sub

    Friend Shared Function GetRx(f As USB3Debugger.FrmMain, register As String) As String
        Type(f, f.txtHDMIRxRegister, register)
        App.Click(f.btnHDMIRxGetRegister)
        Return App.Ui(Function() f.txtHDMIRxValue.Text)
    End Function

    Friend Shared Sub SetRx(f As USB3Debugger.FrmMain, register As String, value As String)
        Type(f, f.txtHDMIRxRegister, register)
        Type(f, f.txtHDMIRxValue, value)
        App.Click(f.btnHDMIRxSetRegister)
    End Sub

    Friend Shared Function GetRx2(f As USB3Debugger.FrmMain, register As String) As String
        Type(f, f.txtHDMIRxRegister2, register)
        App.Click(f.btnHDMIRxGetRegister2)
        Return App.Ui(Function() f.txtHDMIRxValue2.Text)
    End Function

    Friend Shared Sub SetRx2(f As USB3Debugger.FrmMain, register As String, value As String)
        Type(f, f.txtHDMIRxRegister2, register)
        Type(f, f.txtHDMIRxValue2, value)
        App.Click(f.btnHDMIRxSetRegister2)
    End Sub

#End Region

End Class

''' <summary>
''' The hexadecimal checks of the register pages and of the raw report, and
''' the module's error codes as the form reports them.
''' </summary>
Public Class RegisterRuleTests

    <Fact>
    Public Sub HexChecksOfTheRegisterBoxes()
        Dim f = App.Connected()
        Const Bad = "Error The register must be a valid hexadecimal string from 0x00 to 0xFF"
        ' Spaces go and case does not matter; anything not hex, empty or above FF is refused.
        Assert.Equal("07", RegisterJobTests.GetFX3(f, " 0 0"))
        Dim before = RegisterJobTests.GetFX3(f, "1C")
        Assert.Equal("02", RegisterJobTests.GetFX3(f, "01"))
        For Each typed In {"G1", "", "100", "-1", "1.5"}
            Assert.Equal("", RegisterJobTests.GetFX3(f, typed))
            Assert.Equal({Bad}, App.Messages)
        Next
        RegisterJobTests.SetFX3(f, "1C", "1FF")
        Assert.Equal({Bad}, App.Messages)
        Assert.Equal(before, RegisterJobTests.GetFX3(f, "1c"))

        RegisterJobTests.SetFpga(f, "20", "xy")
        Assert.Equal({"Error the new FPGA register value must be a valid hexadecimal string from 0x00 to 0xFF"}, App.Messages)
        RegisterJobTests.GetFpga(f, "2000")
        Assert.Equal({"Error The FPGA register must be a valid hexadecimal string from 0x00 to 0xFF"}, App.Messages)
        RegisterJobTests.SetRx(f, "50", "q")
        Assert.Equal({"Error The registe valuer must be a valid hexadecimal string from 0x00 to 0xFF"}, App.Messages)
        RegisterJobTests.GetRx2(f, "zz")
        Assert.Equal({Bad}, App.Messages)
    End Sub

    <Fact>
    Public Sub RawReportRefusesBadHexAndShowsTheModuleErrors()
        Dim f = App.Connected()
        App.ClearLog()
        RegisterJobTests.Type(f, f.txtSendBytes, "01 0G")
        App.Click(f.btnSend)
        Assert.Equal({"Invalid hexadecimal string"}, App.Messages)
        Assert.DoesNotContain("[TX]", App.Log())

        ' Unknown command 0x15: status 02; FX3 read with length 2: status 03; FX3 register F0: 0B.
        For Each sent In {"31 15 01 00", "32 09 02 00", "33 09 01 F0"}
            App.Ui(Sub()
                       f.txtSendBytes.Text = sent
                       f.btnSend.PerformClick()
                       f.btnReceive.PerformClick()
                   End Sub)
        Next
        Dim log = App.Log()
        Assert.Contains("[RX]: 31  15  01  02  00 ", log)
        Assert.Contains("[RX]: 32  09  01  03  00 ", log)
        Assert.Contains("[RX]: 33  09  01  0B  00 ", log)
    End Sub

    <Fact>
    Public Sub ModuleErrorCodesAsTheFormWordsThem()
        Dim f = App.Connected()
        ' FX3 0xE0-0xFF are write-only commands; 0x00-0x03 are read-only versions.
        Assert.Equal("", RegisterJobTests.GetFX3(f, "F0"))
        Assert.Equal({"USB3 device return: This register cannot be read!"}, App.Messages)
        RegisterJobTests.SetFX3(f, "0", "09")
        Assert.Equal({"USB3 device return: This register cannot be written."}, App.Messages)
        Assert.Equal("07", RegisterJobTests.GetFX3(f, "0"))

        ' A descriptor longer than a report holds: the module refuses the length.
        RegisterJobTests.Type(f, f.txtDescriptor, New String("d"c, 60))
        App.Click(f.btnSetDescriptor)
        Assert.Equal({"Failure"}, App.Messages)
    End Sub

End Class
