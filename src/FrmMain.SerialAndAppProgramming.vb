' Drives an attached device over a HID bridge from the main form. It sends typed text to its UART
' in chunks, reads and writes 16-bit SDI values as hex, and uploads application and OS install
' files to the device's Linux shell. The remaining buttons cover registers, descriptors, input
' selection and a LAN ping. Most paths run through the form's WriteUart, ReadUart, SendFileByUart
' and FX3 register helpers, and replies are judged by substring matches on short ASCII reads.
' ProgramApplication and FlashSystem both stop Timer4 and disable the controls while working, and
' put /dev/ttymxc0 into raw mode only around file transfers.
Imports System.Runtime.InteropServices
Imports VBLibraries.Utils.SharedDeclarations
Imports VBLibraries.Utils
Imports VBLibraries.Utils.BaseUtility
Imports VBLibraries.Components
Imports System.IO
Imports System.IO.Ports
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    Private Delegate Sub AddStringToLog1Delegate(ByVal LineToLog As String, ByVal myTextColor As System.Drawing.Color)
    Private Delegate Sub MarshalToForm(ByVal action As String, ByVal textToAdd As String)

    ''' <summary>
    ''' Request kinds numbered 0 to 2.
    ''' </summary>
    Public Enum RequestType As Integer
        Read = 0
        Write = 1
        Unspecified = 2
    End Enum

#Region "SERIAL - PILOT BOARD DUMP"

    ''' <summary>
    ''' Encodes the text box plus a CR as UTF-8 and writes it in chunks no larger than
    ''' MAXIMUM_UART_WRITE_SIZE. For example, with a limit of 64, text of 100 characters gives 101
    ''' bytes, written as 64 and then 37. The returned code comes from the last chunk only, because
    ''' each write overwrites it. After an exception the message is shown and the code is returned
    ''' as it stood at that point.
    ''' </summary>
    Private Function SendSerialCommand() As HIDCommand.ErrorCode
        Dim bytes As Byte()
        Dim DataOut As Byte() = New Byte(50) {}
        Dim Error_Code As HIDCommand.ErrorCode
        Dim i = 0
        Dim bytesToSend As Integer = HIDCommand.MAXIMUM_UART_WRITE_SIZE
        Try
            bytes = Encoding.UTF8.GetBytes(txtSendBytes.Text + vbCr)
            While (i < bytes.Length)
                ' The chunk shrinks only for the final partial piece. After that, i passes the
                ' array length and the loop ends.
                If (bytes.Length - i) < HIDCommand.MAXIMUM_UART_WRITE_SIZE Then
                    bytesToSend = bytes.Length - i
                End If
                DataOut = New Byte(bytesToSend - 1) {}
                For c = 0 To bytesToSend - 1
                    DataOut(c) = bytes(c + i)
                Next
                Error_Code = WriteUart(0, DataOut)
                ' i always advances by the full limit, even after a short last chunk. That only
                ' pushes it past the end and stops the loop.
                i = i + HIDCommand.MAXIMUM_UART_WRITE_SIZE
            End While
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return Error_Code
    End Function

    Private Sub btnSendSerial_Click(sender As Object, e As EventArgs) Handles btnSendSerial.Click
        SendSerialCommand()
        RichTextBox1.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Enter sends the same command as the button. The text is not cleared, so pressing Enter again
    ''' resends it.
    ''' </summary>
    Private Sub txtSendBytes_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtSendBytes.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            txtSendBytes.Focus()
            SendSerialCommand()
        End If
    End Sub


#End Region
#Region "SENSOR CONTROL - READ WRITE SDI"

    Private Sub btnGetSdiValue_Click(sender As Object, e As EventArgs) Handles btnGetSdiValue.Click
        Dim Error_Code As HIDCommand.ErrorCode = HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
        ' Prefixing "&H" makes the implicit conversion read the text box as hexadecimal. Text that
        ' is not valid hex throws here, and its message is shown.
        Try
            Dim sdiAddress As UInt64 = "&H" + txtSdiAddress.Text
            Dim data(2) As Byte
            ' Asks for two bytes. The array has three elements, and only indexes 0 and 1 are
            ' shown. The returned code is not checked.
            Error_Code = ReadSDI(sdiAddress, 2, data)
            ' data(1) is printed first as the high byte. For example, data(0)=&H34 and
            ' data(1)=&H12 display as "1234".
            txtSdiValue.Text = String.Format("{0:X2}{1:X2}", data(1), data(0))
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnSetSdiValue_Click(sender As Object, e As EventArgs) Handles btnSetSdiValue.Click
        Dim Error_Code As HIDCommand.ErrorCode = HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
        Dim sdiAddress As String = txtSdiAddress.Text
        Dim data(2) As Byte
        Try
            Dim SdiAddressHex As UInt64 = "&H" + sdiAddress
            ' CUShort throws for hex text above FFFF or for text that is not hex. The Catch below
            ' shows the message, and nothing is written.
            Dim sdiData As UInt16 = CUShort("&H" + txtSdiValue.Text)

            ' The value goes out high byte first. For example, "1234" gives data(0)=&H12 and
            ' data(1)=&H34. data(2) stays zero, and the whole three-element array is passed to
            ' WriteSDI.
            data(0) = (sdiData And &HFF00) >> 8
            data(1) = (sdiData And &HFF) >> 0
            Error_Code = WriteSDI(SdiAddressHex, data)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

#Region "Program Application"
    ''' <summary>
    ''' Wakes and logs into the device shell, confirms it answers as Linux, and writes
    ''' StreamerApp.conf. It then sends the firmware, EDID and script files named in the INI,
    ''' registers the script for autostart and forces a reboot. Every step is a fire-and-forget UART
    ''' command, except the two polling loops.
    ''' </summary>
    Public Sub ProgramApplication(IniFileString As String, device As Byte)
        Dim data As Byte() = New Byte(50) {}
        Dim Error_Code As HIDCommand.ErrorCode
        Dim i As Integer, reply As String
        Dim ini As IniFileWrapper = Nothing
        Dim count As Integer = 0
        Dim wait As Integer = 100

        Try

            ' Returns before any UI change, so no cleanup is needed on this path.
            If Not My.Computer.FileSystem.FileExists(IniFileString) Then
                MsgBox("Selected ini file not found!")
                Exit Sub
            End If

            ini = New IniFileWrapper(IniFileString)
            ' Files named in the INI are expected beside the INI itself. Their paths are built as
            ' this folder, "\" and the name.
            Dim path As String = My.Computer.FileSystem.GetParentPath(IniFileString)

            ' The reply to this first line is read but not checked.
            data = Encoding.UTF8.GetBytes("q<QUIT>" + vbCrLf)
            Error_Code = WriteUart(0, data)
            ReadUart(0, 50, data)
            reply = System.Text.Encoding.ASCII.GetString(data).ToString()

            ' 10000 / wait is 100 tries with 100 ms pauses, about ten seconds. The loop stops
            ' early on "syntax error" or "root" in the reply, or right after answering a login
            ' prompt with "root".
            While (count < (10000 / wait))
                data = Encoding.UTF8.GetBytes(vbCrLf)
                Error_Code = WriteUart(0, data)
                Time.Wait(wait)
                ReadUart(0, 50, data)
                reply = System.Text.Encoding.ASCII.GetString(data).ToString()
                If (reply.Contains("syntax error")) Then
                    Exit While
                End If
                If (reply.Contains("root")) Then
                    Exit While
                End If
                ' This give-up check comes before the login test. A prompt first seen on the 100th
                ' try therefore still ends in failure.
                If (count = ((10000 / wait) - 1)) Then
                    MsgBox("Programming issue.")
                    Exit Sub
                End If

                If (reply.Contains("login:") Or reply.Contains("Freescale")) Then
                    ' Only the user name is sent, with no password. The next loop verifies that a
                    ' shell answers.
                    data = Encoding.UTF8.GetBytes("root" + vbCr)
                    Error_Code = WriteUart(0, data)
                    Exit While
                End If
                count = count + 1
            End While
            ' The UI is changed only after the shell has answered. An early exit above leaves
            ' Timer4 and the controls untouched. Timer4 is switched back on at the end of this
            ' method, and with the controls when the uname check below gives up.
            Timer4.Enabled = False
            EnableControl(False)

            pgsAppUpdate.Value = 0
            pgsAppUpdate.Visible = True

            ' Logging stays off for the transfer. The Finally block turns it back on and restores
            ' EnableDebugConsoleWrite from LogState. HidLogState is fixed at False, and that is
            ' the value MyHid.EnableLog receives there.
            Me.EnableLog = False
            Dim LogState As Boolean = Me.EnableDebugConsoleWrite
            Dim HidLogState As Boolean = False

            count = 0
            ' Same budget of 100 tries at 100 ms each. Only a reply containing "Linux" lets
            ' programming go on.
            While (count < (10000 / wait))
                data = Encoding.UTF8.GetBytes("uname -a" + vbCr)
                Error_Code = WriteUart(0, data)
                Time.Wait(wait)
                ReadUart(0, 50, data)
                reply = System.Text.Encoding.ASCII.GetString(data).ToString()
                If (reply.Contains("Linux")) Then
                    Exit While
                End If
                If (count = ((10000 / wait) - 1)) Then
                    MsgBox("Programming issue.")
                    Me.EnableLog = True
                    pgsAppUpdate.Visible = False
                    EnableControl(True)
                    Exit Sub
                End If
                count = count + 1
            End While

            ' SHARE2U hardware gets DEVICEID=0 and every other type gets 2. The value is written
            ' to StreamerApp.conf in the shell's current folder.
            If (ini.HardwareType = IniFileWrapper.DeviceType.SHARE2U) Then
                data = Encoding.UTF8.GetBytes(String.Format("echo DEVICEID={0} > StreamerApp.conf{1}", 0, vbCr))
            Else
                data = Encoding.UTF8.GetBytes(String.Format("echo DEVICEID={0} > StreamerApp.conf{1}", 2, vbCr))
            End If
            Error_Code = WriteUart(0, data)


            ' Raw mode without echo keeps the file bytes sent next from being altered by line
            ' processing or echoed back into the replies.
            data = Encoding.UTF8.GetBytes("stty -F /dev/ttymxc0 raw -echo" + vbCr)
            Error_Code = WriteUart(0, data)

            Try
                lblStreamerApp.Text = "Programming..."

                Dim value As Byte
                ' Bit 7 of the general register is set only for the two file transfers. The other
                ' bits keep the value read here. For example, &H05 becomes &H85 and then &H05
                ' again through the And Not mask.
                GetFX3Register(HIDCommand.FX3Register.GeneralRegister, value)
                value = value Or &H80
                SetFX3Register(HIDCommand.FX3Register.GeneralRegister, value)

                Time.Wait(wait)
                ' The firmware goes first and the EDID file second, both into the shell's current
                ' folder, with a short pause before each.
                SendFileByUart(pgsAppUpdate, (path + "\") + ini.ApplicationFirmwareFile, Nothing)
                Time.Wait(wait)
                SendFileByUart(pgsAppUpdate, (path + "\") + ini.EDIDFile, Nothing)

                value = value And Not &H80
                SetFX3Register(HIDCommand.FX3Register.GeneralRegister, value)

                'chmod
                data = Encoding.UTF8.GetBytes(String.Format("/bin/chmod +x {0}", ini.ApplicationFirmwareFile) + vbCr)
                ' The firmware is made executable by its bare INI name, so it relies on the shell
                ' still being in the folder where it was received.
                Error_Code = WriteUart(0, data)

                'Move the script file to the init.d
                data = Encoding.UTF8.GetBytes("cd /etc/init.d" + vbCr)
                ' Changing to /etc/init.d first makes the script file land there. Later commands
                ' name /etc/init.d/StreamerApp.sh, not ini.ScriptFile.
                Error_Code = WriteUart(0, data)
                SendFileByUart(pgsAppUpdate, (path + "\") + ini.ScriptFile, Nothing)

                'chmod
                data = Encoding.UTF8.GetBytes("cd /home/root" + vbCr)
                ' Returns to /home/root before the chmod and before ./StreamerApp runs.
                Error_Code = WriteUart(0, data)
                data = Encoding.UTF8.GetBytes(String.Format("/bin/chmod +x {0}", "/etc/init.d/StreamerApp.sh") + vbCr)
                Error_Code = WriteUart(0, data)

                'run the command to add the script to autostart after boot
                data = Encoding.UTF8.GetBytes("/usr/sbin/update-rc.d StreamerApp.sh defaults" + vbCr)
                ' update-rc.d with "defaults" registers the script to run at boot.
                Error_Code = WriteUart(0, data)

                ' Strips carriage returns from the script sent from this Windows host, so the
                ' shell can run its lines.
                data = Encoding.UTF8.GetBytes("sed -i 's/\r//' /etc/init.d/StreamerApp.sh" + vbCr)
                Error_Code = WriteUart(0, data)

                ' Normal line handling and echo come back before the remaining commands.
                data = Encoding.UTF8.GetBytes("stty -F /dev/ttymxc0 -raw echo" + vbCr)
                Error_Code = WriteUart(0, data)

                data = Encoding.UTF8.GetBytes("./StreamerApp version" + vbCr)
                Error_Code = WriteUart(0, data)

                ' "-f" forces an immediate reboot. Nothing waits for it to finish or checks the
                ' reply.
                data = Encoding.UTF8.GetBytes("reboot -f" + vbCr)
                Error_Code = WriteUart(0, data)

            Catch ex As Exception
                ' Any failure in the transfer steps is reported with its full text. The Finally
                ' block still restores the labels, logging, progress bar and controls.
                MsgBox(ex.ToString())
            Finally
                lblStreamerApp.Text = ""

                Me.EnableLog = True

                If Not MyHid Is Nothing Then
                    MyHid.EnableLog = HidLogState
                End If

                Me.EnableDebugConsoleWrite = LogState

                pgsAppUpdate.Visible = False
                EnableControl(True)
            End Try

            ' This line also runs when the inner block failed, so the serial line gets its echo
            ' back. The outer Catch shows any exception.
            data = Encoding.UTF8.GetBytes("stty -F /dev/ttymxc0 -raw echo" + vbCr)
            Error_Code = WriteUart(0, data)
            Timer4.Enabled = True

        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try

    End Sub


    ''' <summary>
    ''' Uploads two install scripts from the application folder and confirms one is present on the
    ''' device. It then runs the installer and follows its output until a success line, or until a
    ''' periodic uname reply shows the device is running. Finally it reboots and reports the elapsed
    ''' time. The main loop has no time limit and ends only on one of those replies or an exception.
    ''' </summary>
    Public Sub FlashSystem()
        Dim data As Byte() = New Byte(200) {}
        Dim Error_Code As HIDCommand.ErrorCode
        Dim i As Integer, IsPresent As Byte, reply As String
        Dim count As Integer = 0
        Dim successTest As Match
        Dim progress As Integer
        Dim progressPrev As Integer
        ' lastUnameCheck marks the last uname check, and ticks marks the start. They are kept
        ' separate, so the final message reports the total time.
        Dim lastUnameCheck As UInt64 = Time.GetTickCount()
        Dim ticks As UInt64 = Time.GetTickCount()
        Try
            Timer4.Enabled = False
            Timer2.Enabled = False

            EnableControl(False)

            pggFlashUpdate.Value = 0
            pggFlashUpdate.Visible = True
            lblFlashUpdate.Text = "Flashing..."


            ' Raw mode without echo is on only while the two scripts are sent.
            data = Encoding.UTF8.GetBytes("stty -F /dev/ttymxc0 raw -echo" + vbCr)
            Error_Code = WriteUart(0, data)

            Me.SendFileByUart(pggFlashUpdate, My.Application.Info.DirectoryPath + "\install_yocto.sh", Nothing)
            Me.SendFileByUart(pggFlashUpdate, My.Application.Info.DirectoryPath + "\install_yocto_emmc.sh", Nothing)

            data = Encoding.UTF8.GetBytes("chmod +x install_yocto.sh" + vbCr)
            Error_Code = WriteUart(0, data)
            data = Encoding.UTF8.GetBytes("chmod +x install_yocto_emmc.sh" + vbCr)
            Error_Code = WriteUart(0, data)

            ' Carriage returns from the Windows copies are removed so the scripts run under the
            ' shell.
            data = Encoding.UTF8.GetBytes("sed -i 's/\r//' install_yocto.sh" + vbCr)
            Error_Code = WriteUart(0, data)

            data = Encoding.UTF8.GetBytes("sed -i 's/\r//' install_yocto_emmc.sh" + vbCr)
            Error_Code = WriteUart(0, data)

            data = Encoding.UTF8.GetBytes("ls install_yocto.sh" + vbCr)
            Error_Code = WriteUart(0, data)
            ' Up to five reads look for the file name in the ls output, with no extra pause
            ' between them. The fifth miss ends the method, and the Finally block restores the
            ' controls.
            While (count < 5)
                ReadUart(0, 50, data)
                reply = System.Text.Encoding.ASCII.GetString(data).ToString()
                If (reply.Contains("install_yocto.sh")) Then
                    Exit While
                End If
                If (count = 4) Then
                    MsgBox("Problem when flashing module. Make sure the SD card is inserted and the DIP swich 5 is in ON position.")
                    Exit Sub
                End If
                count = count + 1
            End While

            data = Encoding.UTF8.GetBytes("stty -F /dev/ttymxc0 -raw echo" + vbCr)
            Error_Code = WriteUart(0, data)

            data = Encoding.UTF8.GetBytes("./install_yocto.sh -b scb -t cap -r emmc" + vbCr)
            Error_Code = WriteUart(0, data)

            pggFlashUpdate.Value = 0
            While True

                ' DoEvents keeps the form responsive during the unbounded wait.
                My.Application.DoEvents()
                ReadUart(0, 50, data)
                reply = System.Text.Encoding.ASCII.GetString(data).ToString()
                If (reply.Contains("Yocto installed successfully")) Then
                    Exit While
                End If
                successTest = Regex.Match(reply, "(\d+) files extracted")
                If (successTest.Success) Then
                    ' Extracted-file counts are scaled against 45000. For example, "9000 files
                    ' extracted" gives 9000 * 100 / 45000 = 20. Counts above 45000 give more than
                    ' 100 and are ignored, and the bar only moves forward.
                    progress = CInt((CInt(successTest.Groups(1).Value) * 100 / 45000))

                    If (progress > progressPrev And progress <= 100) Then
                        pggFlashUpdate.Value = progress
                        progressPrev = progress
                    End If

                End If


                ' Every ten seconds uname is sent. A reply naming the device's Linux is also taken
                ' as completion, for when the success line was missed. The timer restarts only
                ' after a failed check.
                If ((lastUnameCheck + 10000) < Time.GetTickCount()) Then
                    data = Encoding.UTF8.GetBytes("uname -a" + vbCr)
                    Error_Code = WriteUart(0, data)

                    Time.Wait(200)
                    ReadUart(0, 50, data)
                    reply = System.Text.Encoding.ASCII.GetString(data).ToString()
                    If (reply.Contains("Linux var-som-mx6")) Then
                        Exit While
                    End If
                    lastUnameCheck = Time.GetTickCount()
                End If


            End While
            pggFlashUpdate.Value = 100

            Timer4.Enabled = True
            Timer2.Enabled = True

            EnableControl(True)
            lblFlashUpdate.Text = ""

            ' The reboot goes out before the message box, so the device restarts while the user
            ' reads it.
            data = Encoding.UTF8.GetBytes("reboot -f" + vbCr)
            Error_Code = WriteUart(0, data)

            ' The tick difference is in milliseconds. For example, 754321 shows as 754.321
            ' seconds.
            MsgBox(String.Format("Device flashed successfully in {0} seconds. Disconnect power and put DIP switch 5 to OFF position and remove SD card.", CType(Time.GetTickCount() - ticks, Decimal) / 1000))
            pggFlashUpdate.Value = 0
            pggFlashUpdate.Visible = False

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' Also after a failure, the controls (and with them Timer2 and Timer4) come back.
            EnableControl(True)
            lblFlashUpdate.Text = ""
            pggFlashUpdate.Visible = False
        End Try

    End Sub


    Private Sub btnApp_Click(sender As Object, e As EventArgs) Handles btnProgramApp.Click
        Dim ofdDialog1 As New OpenFileDialog

        Try
            ofdDialog1.Title = "Select INI file from update package"
            ofdDialog1.Filter = "(*.ini)|*.ini"
            If ofdDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The fixed second argument 19 is passed through as the device byte.
                ProgramApplication(ofdDialog1.FileName, 19)
            End If
        Catch ex As Exception
            DisplayException(Me.Name, ex)
        Finally
        End Try

    End Sub

    Private Delegate Sub enableButtonDelegate(ByVal Button As Button, ByVal Enable As Boolean)
    Private Delegate Sub enableCheckboxDelegate(ByVal cbx As CheckBox, ByVal Enable As Boolean)
    Private Delegate Sub enableComboBOxDelegate(ByVal cbx As ComboBox, ByVal Enable As Boolean)

#End Region

    Private Sub pgsAppUpdate_Click(sender As Object, e As EventArgs) Handles pgsAppUpdate.Click

    End Sub

    ''' <summary>
    ''' Sends the byte &amp;H03. DataOut has two elements, and the second stays zero. Errors and
    ''' exceptions are ignored.
    ''' </summary>
    Private Sub btnEOF_Click(sender As Object, e As EventArgs) Handles btnETX.Click
        Dim DataOut As Byte() = New Byte(1) {}
        Dim Error_Code As HIDCommand.ErrorCode
        Dim i As Integer

        Try
            DataOut(0) = &H3
            Error_Code = WriteUart(0, DataOut)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same as the ETX handler, but with &amp;H02.
    ''' </summary>
    Private Sub btnSTX_Click(sender As Object, e As EventArgs) Handles btnSTX.Click
        Dim DataOut As Byte() = New Byte(1) {}
        Dim Error_Code As HIDCommand.ErrorCode
        Dim i As Integer

        Try
            DataOut(0) = &H2
            Error_Code = WriteUart(0, DataOut)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnFlashModule_Click(sender As Object, e As EventArgs) Handles btnFlashModule.Click
        FlashSystem()
    End Sub

    Private Sub cbxSDI2USB3_CheckedChanged_1(sender As Object, e As EventArgs) Handles cbxSDI2USB3.CheckedChanged


    End Sub

    ''' <summary>
    ''' The chosen image path is stored in settings and saved at once, so it survives a restart.
    ''' </summary>
    Private Sub btnShare2UBinBrowse_Click(sender As Object, e As EventArgs) Handles btnShare2UBinBrowse.Click
        Dim o As New OpenFileDialog

        o.Title = "Select flash file to program"
        o.Filter = "(*.img)|*.img"
        o.FileName = txtShare2UBin.Text

        If (o.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            txtShare2UBin.Text = o.FileName
            My.Settings.EEPROMShare2UBin = txtShare2UBin.Text
            My.Settings.Save()
        End If
    End Sub

    Private Sub btnCAM300BinBrowse_Click(sender As Object, e As EventArgs) Handles btnCAM300BinBrowse.Click
        Dim o As New OpenFileDialog

        o.Title = "Select flash file to program"
        o.Filter = "(*.img)|*.img"
        o.FileName = txtCAM300Bin.Text

        If (o.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            txtCAM300Bin.Text = o.FileName
            My.Settings.EEPROMCAM300Bin = txtCAM300Bin.Text
            My.Settings.Save()
        End If
    End Sub

#Region "Descriptor Programming"
    Private Sub btnSetDescriptor_Click(sender As Object, e As EventArgs) Handles btnSetDescriptor.Click
        Try
            Dim Error_Code As HIDCommand.ErrorCode = HIDCommand.ErrorCode.HID_ACK
            Dim DataOut As Byte() = New Byte(50) {}
            ' An empty text box gives an empty array, which is replaced by a two-element array of
            ' zeros so WriteDescriptor always gets data. Any result other than HID_ACK counts as
            ' failure.
            DataOut = System.Text.Encoding.UTF8.GetBytes(txtDescriptor.Text)
            If (DataOut.Length = 0) Then
                ReDim Preserve DataOut(1)
                DataOut(0) = 0
            End If
            Error_Code = WriteDescriptor(0, DataOut)
            If (Error_Code <> HIDCommand.ErrorCode.HID_ACK) Then
                MsgBox("Failure")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    Private Sub btnGetDescriptor_Click(sender As Object, e As EventArgs) Handles btnGetDescriptor.Click

        ' Requests 50 bytes into a 51-byte buffer. The result is not checked, and the ASCII
        ' decoding keeps any zero bytes in the displayed string.
        Dim buffer As Byte() = New Byte(50) {}
        ReadDescriptor(0, 50, buffer)
        txtDescriptor.Text = System.Text.Encoding.ASCII.GetString(buffer).ToString()

    End Sub
#End Region

    Private Sub lblSyncOffset_Click(sender As Object, e As EventArgs) Handles lblSyncOffset.Click

    End Sub

    Private Sub DescText_TextChanged(sender As Object, e As EventArgs) Handles DescText.TextChanged

    End Sub

    ''' <summary>
    ''' Toggling the checkbox either way clears the terminal view.
    ''' </summary>
    Private Sub cbxAutoProgHD_CheckedChanged(sender As Object, e As EventArgs) Handles cbxAutoProgHD.CheckedChanged
        rtbTerminal.Clear()
    End Sub

    ''' <summary>
    ''' Writes a two-byte zero array to SPI EEPROM offset 0 and then resets the FX3. Neither result
    ''' is checked.
    ''' </summary>
    Private Sub btnPutInBootloader_Click(sender As Object, e As EventArgs) Handles btnPutInBootloader.Click
        Dim d(1) As Byte
        d(0) = 0
        WriteSPIEEPROM(0, d)
        ResetFX3()
    End Sub

    ''' <summary>
    ''' Parses the address and packs its first four bytes into an Int32 in machine byte order for
    ''' SendARP, which fills the six-byte buffer. The result is formatted as hyphenated hex pairs,
    ''' for example "00-11-22-33-44-55". A parse failure or any other exception returns an empty
    ''' string. The SendARP result is not checked.
    ''' </summary>
    Public Shared Function GetMac(ByVal ipAddr As String) As String
        Dim macAddr As String = String.Empty
        Try
            Dim ip As System.Net.IPAddress
            ip = System.Net.IPAddress.Parse(ipAddr)
            Dim addrBytes As Byte() = ip.GetAddressBytes()
            Dim intAddr As Integer = BitConverter.ToInt32(addrBytes, 0)
            Dim macbyte As Byte() = New Byte(5) {}
            Dim macLength As Integer = macbyte.Length
            SendARP(intAddr, 0, macbyte, macLength)
            macAddr = BitConverter.ToString(macbyte, 0, macbyte.Length)
        Catch ex As Exception
            System.Diagnostics.Debug.Write(ex.Message)
        End Try
        Return macAddr
    End Function

#Region "Input Selection"
    ''' <summary>
    ''' The four input buttons differ only in the value, 0 to 3, sent with FX3_CMD_CURRENT_INPUT. A
    ''' non-ACK result or an exception ends the handler without telling the user.
    ''' </summary>
    Private Sub btnInput1_Click(sender As Object, e As EventArgs) Handles btnInput1.Click
        Try
            Dim Error_Code As HIDCommand.ErrorCode = SetFX3Register(HIDCommand.FX3Command.FX3_CMD_CURRENT_INPUT, 0)
            If Error_Code <> HIDCommand.ErrorCode.HID_ACK Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnInput2_Click(sender As Object, e As EventArgs) Handles btnInput2.Click
        Try
            Dim Error_Code As HIDCommand.ErrorCode = SetFX3Register(HIDCommand.FX3Command.FX3_CMD_CURRENT_INPUT, 1)
            If Error_Code <> HIDCommand.ErrorCode.HID_ACK Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnInput3_Click(sender As Object, e As EventArgs) Handles btnInput3.Click
        Try
            Dim Error_Code As HIDCommand.ErrorCode = SetFX3Register(HIDCommand.FX3Command.FX3_CMD_CURRENT_INPUT, 2)
            If Error_Code <> HIDCommand.ErrorCode.HID_ACK Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnInput4_Click(sender As Object, e As EventArgs) Handles btnInput4.Click
        Try
            Dim Error_Code As HIDCommand.ErrorCode = SetFX3Register(HIDCommand.FX3Command.FX3_CMD_CURRENT_INPUT, 3)
            If Error_Code <> HIDCommand.ErrorCode.HID_ACK Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

    Private Sub btnTestLan_Click(sender As Object, e As EventArgs) Handles btnTestLan.Click
        ' Four register reads fill data(0) to data(3) as dotted-decimal octets. The fifth element
        ' is never used.
        Dim data As Byte() = New Byte(4) {}
        GetFX3Register(HIDCommand.FX3Register.REG_IP_ADDR_0, data(0))
        GetFX3Register(HIDCommand.FX3Register.REG_IP_ADDR_1, data(1))
        GetFX3Register(HIDCommand.FX3Register.REG_IP_ADDR_2, data(2))
        GetFX3Register(HIDCommand.FX3Register.REG_IP_ADDR_3, data(3))

        ' Ping returns True only when a reply arrives in time.
        If (My.Computer.Network.Ping(String.Format("{0}.{1}.{2}.{3}", data(0), data(1), data(2), data(3))) = True) Then
            MsgBox("Server pinged successfully.")
        Else
            MsgBox("Ping request timed out.")
        End If
    End Sub
    ''' <summary>
    ''' Writes 0 and then 1 to register &amp;HFC. With no Handles clause, nothing in this file
    ''' attaches it to a control.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs)
        SetFX3Register(&HFC, 0)
        SetFX3Register(&HFC, 1)
    End Sub

End Class
