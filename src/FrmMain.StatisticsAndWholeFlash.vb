' Handles the main form's events for a polling register test, live video and renderer statistics,
' capture and audio settings, USB error counters, and EEPROM and flash programming. Button1's loop
' and Button2 share the TestIson flag; Button2 can only stop the loop because the loop pumps
' messages between polls. Timer3 keeps per-graph frame counts and timestamps in form fields so
' each tick can turn frame deltas into a rate. The browse buttons store image paths in
' My.Settings, and FastProgramEntireFlash reads them from there when it picks an image. Long
' device operations switch EnableLog off and disable controls, and their Finally blocks restore
' both.
Imports System.Drawing.Imaging
Imports VBLibraries.Utils.BaseUtility

Partial Friend Class FrmMain
    Inherits System.Windows.Forms.Form

#Region "3153 register exercice"

    ''' <summary>
    ''' Polls until the device reports bit 0 set in register 5 of map 3, counting attempts in
    ''' TextBox2 and hits in TextBox1, then stops after the first hit or when Button2 clears
    ''' TestIson.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' The button states are swapped here so that only Stop is usable while the loop runs;
            ' Finally swaps them back on every exit path.
            Button1.Enabled = False
            Button2.Enabled = True
            TestIson = True
            TextBox1.Text = ""
            TextBox2.Text = ""
            Dim byt As Byte
            Dim count As ULong = 0
            Dim count2 As ULong = 0
            Dim Err As HIDCommand.ErrorCode

            ' Logging is switched off for the whole run and is not switched back on in this
            ' method.
            EnableLog = False
            ' Register 5 of map 0 is cleared once before the loop, and each pass then sets it to 1
            ' before waiting and reading back.
            Err = SetFPGARegister(0, 5, 0)
            While TestIson
                Err = SetFPGARegister(0, 5, 1)
                Time.Wait(10000)
                Err = GetFPGARegister(3, 5, byt)
                ' A hit needs both an ACK and bit 0 set; a failed read counts only as an attempt.
                ' For example, byt = &H03 with HID_ACK counts, but byt = &H02 does not.
                If (Err = HIDCommand.ErrorCode.HID_ACK) And ((byt And &H1) = 1) Then
                    count = count + 1
                End If
                ' While no hit has been seen, the register is written back to 0, so each pass goes
                ' 0 then 1 on the device.
                If count = 0 Then
                    SetFPGARegister(0, 5, 0)
                End If
                count2 = count2 + 1
                TextBox1.Text = count.ToString
                TextBox2.Text = count2.ToString
                ' Lets pending UI messages run, including a Button2 click; without it TestIson
                ' could never turn False from the UI while the loop runs.
                My.Application.DoEvents()
                Time.Wait(2000)
                ' The loop ends after the first successful read, so count never goes above 1.
                If count > 0 Then
                    TestIson = False
                End If
            End While

        Catch ex As Exception
            ' Clears the flag so a later Button1 run starts from a known state; the exception text
            ' is shown to the user.
            TestIson = False
            MsgBox(ex.ToString)

        Finally
            Button1.Enabled = True
            Button2.Enabled = False
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Only clears the flag; the loop in Button1_Click_1 notices it at its next check.
        TestIson = False
    End Sub
#End Region

    ''' <summary>
    ''' Refreshes the labels on each tick with three independent Try blocks, so a failure in the
    ''' analyser, graph1 or graph2 part does not stop the others from updating. Exceptions are
    ''' swallowed and leave the labels unchanged.
    ''' </summary>
    Private Sub Timer3_Tick1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        Dim now As DateTime
        Dim now2 As DateTime

        Dim framerate As Double
        ' The one statistics record is reused for graph1 and then graph2, and each
        ' GetRenderStatistics call refills it.
        Dim rdp As GENIE1080P.DSVideoGraph.RendereringProp
        Try
            If Not graph1 Is Nothing AndAlso graph1.isGraphRunning AndAlso graph1.isSyriliaAnalyserWorking Then
                'Format
                Dim frmt As GENIE1080P.DSVideoGraph.VideoFormat
                frmt = New GENIE1080P.DSVideoGraph.VideoFormat
                ' Sets -1 in every field so a call that fills nothing falls through to "No Format
                ' Detected!".
                frmt.FrameRate = -1
                frmt.Height = -1
                frmt.Width = -1
                If Not graph1 Is Nothing AndAlso graph1.isGraphRunning Then
                    graph1.GetSyriliaAnalyzerResolution(frmt)
                End If
                ' The full label needs width, height and rate; with a size but no positive rate
                ' only the size is shown.
                If frmt.Width > 0 AndAlso frmt.Height > 0 AndAlso frmt.FrameRate > 0 Then
                    Label24.Text = String.Format("{0}x{1}@{2} fps", frmt.Width, frmt.Height, frmt.FrameRate)
                Else
                    If frmt.Width > 0 AndAlso frmt.Height > 0 Then
                        Label24.Text = String.Format("{0}x{1}", frmt.Width, frmt.Height)
                    Else
                        Label24.Text = "No Format Detected!"
                    End If
                End If

                'PTS
                Dim l_pts1 As Long = -1
                Dim l_pts2 As Long = -1
                If Not graph1 Is Nothing AndAlso graph1.isGraphRunning Then
                    graph1.GetSyriliaAnalyzerPTS(l_pts1, l_pts2)
                End If
                ' The PTS values are divided by 10000 for milliseconds. For example, 5,000,000 and
                ' 5,123,456 show "500ms --> 512ms", and the difference 123,456 shows "12.3456ms",
                ' with the integer part from Int(123456/10000) and the fraction from 123456 Mod
                ' 10000.
                If l_pts1 >= 0 AndAlso Not l_pts2 < 0 Then
                    Label25.Text = String.Format("{0}ms --> {1}ms", Int(l_pts1 / 10000.0), Int(l_pts2 / 10000.0))
                    Label27.Text = String.Format("{0}.{1:0000}ms", Int((l_pts2 - l_pts1) / 10000.0), Int((l_pts2 - l_pts1) Mod 10000))
                Else
                    Label25.Text = "No PTS Detected!"
                    Label27.Text = "No PTS Detected!"
                End If
            Else
            End If

        Catch ex As Exception

        End Try
        Try
            If Not graph1 Is Nothing AndAlso graph1.isGraphRunning Then
                If graph1.GetRenderStatistics(rdp) Then
                    ' The instant rate is recalculated only after more than 50 new frames; between
                    ' updates the label keeps its last value. For example, 60 new frames over 1000
                    ' ms gives 60 / 1000 * 1000 = 60.00.
                    If (rdp.FramesDrawn - currentFrames > 50) Then
                        Dim diffTime As TimeSpan
                        now = DateTime.Now
                        framerate = rdp.FramesDrawn - currentFrames
                        diffTime = now.Subtract(currentTime)
                        framerate /= diffTime.TotalMilliseconds
                        framerate *= 1000
                        lblInstantFrameRate.Text = String.Format("{0:0.00}", framerate)
                        ' Stores the time and frame count of this update as the baseline for the
                        ' next delta.
                        currentTime = now
                        currentFrames = rdp.FramesDrawn
                    End If
                    ' The average rate is divided by 100 before display, so a raw value of 5994
                    ' shows as 59.94.
                    lblAverageFrameRate.Text = String.Format("{0:0.00}", rdp.AverageFrameRate / 100.0)
                    lblFrameDisplayed.Text = rdp.FramesDrawn.ToString
                    lblFrameDropped.Text = rdp.FramesDropped.ToString
                    lblJitter.Text = rdp.Jitter.ToString
                    lblSyncOffset.Text = rdp.SyncOffset.ToString
                    lblDevSyncOffset.Text = rdp.DevSyncOffset.ToString
                Else
                    ' When the statistics call fails, every label except the instant rate shows
                    ' "Error", and the instant rate keeps its last value.
                    Dim errorStr As String = "Error"
                    lblAverageFrameRate.Text = errorStr
                    lblFrameDisplayed.Text = errorStr
                    lblFrameDropped.Text = errorStr
                    lblJitter.Text = errorStr
                    lblSyncOffset.Text = errorStr
                    lblDevSyncOffset.Text = errorStr
                End If
            Else
                ' Resets the baseline while graph1 is stopped so the next run counts frames from
                ' zero; currentTime is left as it is.
                currentFrames = 0
            End If
        Catch ex As Exception

        End Try
        ' Mirrors the graph1 block with the currentFrames2 and currentTime2 baseline and the
        ' labels ending in 2.
        Try
            If Not graph2 Is Nothing AndAlso graph2.isGraphRunning Then
                If graph2.GetRenderStatistics(rdp) Then
                    If (rdp.FramesDrawn - currentFrames2 > 50) Then
                        Dim diffTime As TimeSpan
                        now2 = DateTime.Now
                        framerate = rdp.FramesDrawn - currentFrames2
                        diffTime = now2.Subtract(currentTime2)
                        framerate /= diffTime.TotalMilliseconds
                        framerate *= 1000
                        lblInstantFrameRate2.Text = String.Format("{0:0.00}", framerate)
                        currentTime2 = now2
                        currentFrames2 = rdp.FramesDrawn
                    End If
                    lblAverageFrameRate2.Text = String.Format("{0:0.00}", rdp.AverageFrameRate / 100.0)
                    lblFrameDisplayed2.Text = rdp.FramesDrawn.ToString
                    lblFrameDropped2.Text = rdp.FramesDropped.ToString
                    lblJitter2.Text = rdp.Jitter.ToString
                    lblSyncOffset2.Text = rdp.SyncOffset.ToString
                    lblDevSyncOffset2.Text = rdp.DevSyncOffset.ToString
                Else
                    Dim errorStr As String = "Error"
                    lblAverageFrameRate2.Text = errorStr
                    lblFrameDisplayed2.Text = errorStr
                    lblFrameDropped2.Text = errorStr
                    lblJitter2.Text = errorStr
                    lblSyncOffset2.Text = errorStr
                    lblDevSyncOffset2.Text = errorStr
                End If
            Else
                currentFrames2 = 0
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A running graph is stopped before the analyser flag changes, so the new flag takes effect
    ''' only when capture starts again.
    ''' </summary>
    Private Sub cbxUseanalyser_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxUseanalyser.CheckedChanged
        If Not graph1 Is Nothing Then
            If graph1.isGraphRunning Then
                StopVideoCapture()
            End If
            graph1.UseAnalyzerFilter = cbxUseanalyser.Checked
        End If
    End Sub
    ''' <summary>
    ''' Finds the capability whose formatted text equals cbxCaps' text, in the form "&lt;subtype&gt;
    ''' 1920x1080 (30Hz-60Hz)", and makes it graph1's selected capability. The loop does not break,
    ''' so the last matching entry wins.
    ''' </summary>
    Private Sub cbxFrameRate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxFrameRate.SelectedValueChanged
        If Not graph1 Is Nothing AndAlso Not graph1.VideoCapabilities Is Nothing Then
            Dim currentText As String = cbxCaps.Text
            For Each vidcap As GENIE1080P.DSVideoGraph.VideoCapabilitiesDef In graph1.VideoCapabilities
                If (currentText = String.Format("{0} {1}x{2} ({3}Hz-{4}Hz)", vidcap.subTypeName, vidcap.Width, vidcap.Height, vidcap.MinFrameRate, vidcap.MaxFrameRate)) Then
                    graph1.SelectedCap = vidcap
                    ' An empty rate box leaves the capability's average rate unchanged, as does
                    ' text that isNumber rejects against the capability's min and max rates.
                    If Not cbxFrameRate.Text = "" Then
                        If isNumber(cbxFrameRate.Text, vidcap.MinFrameRate, vidcap.MaxFrameRate) Then
                            graph1.SelectedCap.AvgFrameRate = CSng(cbxFrameRate.Text)
                        End If
                    End If
                End If
            Next
        End If
    End Sub
    Private Sub cbxFrameRate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxFrameRate.TextChanged
    End Sub
    ''' <summary>
    ''' Rebuilds the video, audio and renderer lists and both menus; any exception stops the
    ''' remaining refresh calls without a message.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            ListVideoCaptureDeviceInCombobox()
            ListVideoCaptureDeviceInCombobox2()
            ListAudioCaptureDeviceInCombobox()
            ListAudioRendererInCombobox()
            updatemenu()
            updatemenu2()
        Catch ex As Exception

        End Try
    End Sub
#Region "Audio Part"
    ''' <summary>
    ''' Records the chosen audio device name and then calls BreakAudioGraph; choosing a renderer
    ''' below only records its name.
    ''' </summary>
    Private Sub cbxAudioDevice_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxAudioDevice.SelectedIndexChanged
        SelectedAudioFilterName = cbxAudioDevice.Text
        BreakAudioGraph()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntPlayAudio.Click
        PlayAudio()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopAudio.Click
        StopAudioCapture()
    End Sub

    Private Sub cbxAudioRender_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxAudioRender.SelectedIndexChanged
        SelectedAudioRendererName = cbxAudioRender.Text

    End Sub

#End Region

    ''' <summary>
    ''' Closing the video window while graph1 runs reuses the Stop button's click path, but only if
    ''' that button is enabled.
    ''' </summary>
    Private Sub form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles form1.FormClosing
        If Not graph1 Is Nothing AndAlso graph1.isGraphRunning AndAlso btnStop.Enabled Then
            btnStop.PerformClick()
        End If
    End Sub
    Private Sub form2_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles form2.FormClosing
        If Not graph2 Is Nothing AndAlso graph2.isGraphRunning AndAlso btnStop2.Enabled Then
            btnStop2.PerformClick()
        End If

    End Sub
    Public Sub ResizeVideo()
    End Sub

    Private Sub pbxCapture_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbxCapture.SizeChanged
        ResizeVideo()
    End Sub
#Region "CYUSB3017 PHY Over Current management"

    ''' <summary>
    ''' Builds a 16-bit counter from two byte registers read MSB first. For example, MSB &amp;H01
    ''' and LSB &amp;H2C give 1 * 256 + 44 = 300. The read results are not checked, so a failed read
    ''' shows whatever is left in byt.
    ''' </summary>
    Private Sub GetUSBErrors(ByVal addressMSB As Byte, ByVal addressLSB As Byte, ByRef txt As Label)
        Dim byt As Byte
        GetFX3Register(addressMSB, byt)
        Dim cpt As Integer = byt
        GetFX3Register(addressLSB, byt)
        cpt *= 256
        cpt += byt
        txt.Text = cpt
    End Sub
    ''' <summary>
    ''' Fills each PHY error label from its MSB/LSB register pair, ending with the total count.
    ''' </summary>
    Private Sub DisplayPhyErrors()
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_PHY_TRAIN_MSB, HIDCommand.FX3Register.REG_USB_PHY_TRAIN_LSB, Me.lbPhyTrainErrs) 'PHY_STAT_TRAIN_ERR_CNT_MSB, PHY_STAT_TRAIN_ERR_CNT_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_PHY_CRC32_MSB, HIDCommand.FX3Register.REG_USB_PHY_CRC32_LSB, Me.lbPhyCrc32Errs) 'PHY_STAT_CRC32_ERR_CNT_MSB, PHY_STAT_CRC32_ERR_CNT_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_PHY_CRC16_MSB, HIDCommand.FX3Register.REG_USB_PHY_CRC16_LSB, Me.lbPhyCrc16Errs) 'PHY_STAT_CRC16_ERR_CNT_MSB, PHY_STAT_CRC16_ERR_CNT_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_PHY_CRC5_MSB, HIDCommand.FX3Register.REG_USB_PHY_CRC5_LSB, Me.lbPhyCrc5Errs) 'PHY_STAT_CRC5_ERR_CNT_MSB, PHY_STAT_CRC5_ERR_CNT_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_PHY_DISP_MSB, HIDCommand.FX3Register.REG_USB_PHY_DISP_LSB, Me.lbPhyDispErrs) 'PHY_STAT_DISPRTY_ERR_CNT_MSB, PHY_STAT_DISPRTY_ERR_CNT_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_PHY_UFW_MSB, HIDCommand.FX3Register.REG_USB_PHY_UFW_LSB, Me.lbPhyUfwErrs) 'PHY_STAT_UFW_ERR_CNT_MSB PHY_STAT_UFW_ERR_CNT_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_PHY_OFW_MSB, HIDCommand.FX3Register.REG_USB_PHY_OFW_LSB, Me.lbPhyOfwErrs) 'PHY_STAT_OFW_ERR_CNT_MSB, PHY_STAT_OFW_ERR_CNT_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_PHY_DECODE_MSB, HIDCommand.FX3Register.REG_USB_PHY_DECODE_LSB, Me.lbPhyDecErrs) 'PHY_STAT_DEC_ERR_CNT_MSB, PHY_STAT_DEC_ERR_CNT_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_PHY_ERR_MSB, HIDCommand.FX3Register.REG_USB_PHY_ERR_LSB, Me.lblTotalPhyErr) 'PHY_STAT_TOTAL_ERR_CNT_MSB, PHY_STAT_TOTAL_ERR_CNT_LSB
    End Sub

    ''' <summary>
    ''' Reads link error counters 14 down to 0 and then the total link error count, one register
    ''' pair per label.
    ''' </summary>
    Private Sub DisplayLinkErrors()
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_LNK_14_MSB, HIDCommand.FX3Register.REG_USB_LNK_14_LSB, Me.lbLink14) 'LNK_STAT_ERR_COUNT_14_MSB, LNK_STAT_ERR_COUNT_14_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_LNK_13_MSB, HIDCommand.FX3Register.REG_USB_LNK_13_LSB, Me.lbLink13) 'LNK_STAT_ERR_COUNT_13_MSB, LNK_STAT_ERR_COUNT_13_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_LNK_12_MSB, HIDCommand.FX3Register.REG_USB_LNK_12_LSB, Me.lbLink12) 'LNK_STAT_ERR_COUNT_12_MSB, LNK_STAT_ERR_COUNT_12_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_LNK_11_MSB, HIDCommand.FX3Register.REG_USB_LNK_11_LSB, Me.lbLink11) 'LNK_STAT_ERR_COUNT_11_MSB, LNK_STAT_ERR_COUNT_11_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_LNK_10_MSB, HIDCommand.FX3Register.REG_USB_LNK_10_LSB, Me.lbLink10) 'LNK_STAT_ERR_COUNT_10_MSB, LNK_STAT_ERR_COUNT_10_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_LNK_9_MSB, HIDCommand.FX3Register.REG_USB_LNK_9_LSB, Me.lbLink9) 'LNK_STAT_ERR_COUNT_9_MSB, LNK_STAT_ERR_COUNT_9_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_LNK_8_MSB, HIDCommand.FX3Register.REG_USB_LNK_8_LSB, Me.lbLink8) 'LNK_STAT_ERR_COUNT_8_MSB, LNK_STAT_ERR_COUNT_8_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_LNK_7_MSB, HIDCommand.FX3Register.REG_USB_LNK_7_LSB, Me.lbLink7) 'LNK_STAT_ERR_COUNT_7_MSB, LNK_STAT_ERR_COUNT_7_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_LNK_6_MSB, HIDCommand.FX3Register.REG_USB_LNK_6_LSB, Me.lbLink6) 'LNK_STAT_ERR_COUNT_6_MSB, LNK_STAT_ERR_COUNT_6_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_LNK_5_MSB, HIDCommand.FX3Register.REG_USB_LNK_5_LSB, Me.lbLink5) 'LNK_STAT_ERR_COUNT_5_MSB, LNK_STAT_ERR_COUNT_5_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_LNK_4_MSB, HIDCommand.FX3Register.REG_USB_LNK_4_LSB, Me.lbLink4) 'LNK_STAT_ERR_COUNT_4_MSB, LNK_STAT_ERR_COUNT_4_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_LNK_3_MSB, HIDCommand.FX3Register.REG_USB_LNK_3_LSB, Me.lbLink3) 'LNK_STAT_ERR_COUNT_3_MSB, LNK_STAT_ERR_COUNT_3_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_LNK_2_MSB, HIDCommand.FX3Register.REG_USB_LNK_2_LSB, Me.lbLink2) 'LNK_STAT_ERR_COUNT_2_MSB, LNK_STAT_ERR_COUNT_2_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_LNK_1_MSB, HIDCommand.FX3Register.REG_USB_LNK_1_LSB, Me.lbLink1) 'LNK_STAT_ERR_COUNT_1_MSB, LNK_STAT_ERR_COUNT_1_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_LNK_0_MSB, HIDCommand.FX3Register.REG_USB_LNK_0_LSB, Me.lbLink0) 'LNK_STAT_ERR_COUNT_0_MSB, LNK_STAT_ERR_COUNT_0_LSB
        GetUSBErrors(HIDCommand.FX3Register.REG_USB_LINK_ERR_MSB, HIDCommand.FX3Register.REG_USB_LINK_ERR_LSB, Me.lblTotalLinkErr) 'LNK_STAT_TOTAL_ERR_CNT_MSB, LNK_STAT_TOTAL_ERR_CNT_LSB
    End Sub

#End Region
    ''' <summary>
    ''' Reads the SPI EEPROM into the chosen file, with progress shown in pgsSPIFPGAUpdate. Because
    ''' the Exit Sub calls sit inside Try, cancelling the dialog or a failed stop still runs
    ''' Finally, which restores the controls and the log flag.
    ''' </summary>
    Private Sub bntSaveEEPROMToBin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntSaveEEPROMToBin.Click
        EnableControl(False)
        pgsSPIFPGAUpdate.Value = 0
        pgsSPIFPGAUpdate.Visible = True
        EnableLog = False
        Try
            Dim fd As New System.Windows.Forms.SaveFileDialog
            fd.Title = "Select  binary file to save EEPROM data to"
            fd.Filter = "(*.bin)|*.bin|(*.bit)|*.bit"
            If fd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim errr As HIDCommand.ErrorCode
                ' The FPGA download must be stopped and ACKed before the EEPROM is read; any other
                ' code is reported and the save is abandoned.
                errr = StopFPGADownload()

                If errr = HIDCommand.ErrorCode.HID_ACK Then
                Else
                    MessageBoxHIDErrorCode(errr, FrmMain.RequestType.Read)
                    Exit Sub
                End If
                lblFPGAUpdateProg.Text = "Reading..."
                If SaveSPIEEPROMToFile(pgsSPIFPGAUpdate, fd.FileName) Then
                    MsgBox("FPGGA EEPROM Save to file!")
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
    ''' Programs the SPI EEPROM from the chosen file in three steps: stop the FPGA download, erase
    ''' sector by sector, then write. An early exit still runs Finally and restores the UI.
    ''' </summary>
    Private Sub bntProgramEEPROMFromBin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntProgramEEPROMFromBin.Click

        EnableControl(False)
        pgsSPIFPGAUpdate.Value = 0
        pgsSPIFPGAUpdate.Visible = True
        EnableLog = False
        Try
            Dim fd As New System.Windows.Forms.OpenFileDialog
            fd.Title = "Select Bin file to program EEPROM"
            fd.Filter = "(*.bin)|*.bin|(*.bit)|*.bit"
            If fd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim errr As HIDCommand.ErrorCode
                errr = StopFPGADownload()
                If errr = HIDCommand.ErrorCode.HID_ACK Then
                Else
                    MessageBoxHIDErrorCode(errr, FrmMain.RequestType.Read)
                    Exit Sub
                End If
                lblFPGAUpdateProg.Text = "Erasing..."
                ' Programming goes ahead only after the erase reports success.
                If EraseSPIEEPROMSectorBySector(pgsSPIFPGAUpdate) = False Then
                    Exit Sub
                End If
                lblFPGAUpdateProg.Text = "Programming..."
                Dim start As ULong = Time.GetTickCount()
                If ProgramSPIEEPROMFromFile(pgsSPIFPGAUpdate, fd.FileName) Then
                    ' The message treats the tick difference divided by 1000 as seconds.
                    MsgBox(String.Format("FPGA bitstream Programmed in {0} seconds!", (Time.GetTickCount() - start) / 1000))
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
    Private Sub GroupBox14_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox14.Enter

    End Sub


    Private Sub btnBootProgram_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBootProgram.Click
        FastProgramEntireFlash()
    End Sub
    ''' <summary>
    ''' Picks a flash image by USB product ID and passes it to ProgramSPIImage, and falls back to
    ''' the checkbox choice for IDs matching no known group. The form stays disabled during
    ''' programming and is enabled again on the normal path, the no-selection exit and the Catch
    ''' path.
    ''' </summary>
    Private Sub FastProgramEntireFlash()
        Try
            Dim center As Point = New Point((Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2, (Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2)

            Connect()
            txtProgramming.Show()
            txtProgramming.BringToFront()
            txtProgramming.Visible = True

            Dim productid As Integer = MyHid.DeviceAttributes.ProductID
            ' Only devices with a product ID below 200 get two zero bytes written at EEPROM
            ' address 0 and then FX3 register 255 set to 1, followed by a pause. Non-numeric text
            ' in txtFlashAddress throws here, and the Catch shows it and restores the UI.
            If productid < 200 Then
                Dim errr As HIDCommand.ErrorCode
                errr = HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
                Dim addr As ULong = txtFlashAddress.Text()
                Dim zeroBytes As Byte() = New Byte() {0, 0}
                'clear the flash
                errr = WriteSPIEEPROM(CULng("&H" & 0), zeroBytes)
                SetFX3Register(255, 1)
                Time.Wait(2000)
            End If

            ' Selects the first tree node before the form is disabled for programming.
            TreeView1.SelectedNode = TreeView1.Nodes(0)
            Me.Enabled = False

            ' Product-ID groups are checked before any checkbox, so a recognised device ignores
            ' the checkbox state, and the image paths come from My.Settings as saved by the browse
            ' handlers.
            If productid = ProductIDGalvirix4K Or productid = ProductIDDalmevel4K Then
                ProgramSPIImage(My.Settings.EEPROM4K2USB3Bin)
            ElseIf productid = ProductIDGalvirix Or productid = ProductIDDalmevel Then
                ProgramSPIImage(My.Settings.EEPROMDVIUSBBin)
            ElseIf productid = ProductIDGalvirixVGA2USB3 Or productid = ProductIDDalmevelVGA2USB3 Then
                ProgramSPIImage(My.Settings.EEPROMVGA2USB3Bin)
            ElseIf productid = ProductIDGalvirixSDI2USB3 Then
                ProgramSPIImage(My.Settings.EEPROMSDI2USB3Bin)
            Else
                ' When no checkbox is ticked, nothing is programmed; the message is shown and the
                ' UI is restored before returning.
                If (cbx4K2USB3.Checked = False And cbxDVIUSB.Checked = False And cbxVGA2USB3.Checked = False And cbxSDI2USB3.Checked = False And cbxSHARE1.Checked = False And cbxSHARE2U.Checked = False And cbxCAM300.Checked = False And cbxSHARE2.Checked = False) Then
                    MsgBox("You must select which type of device you need to update by checking the right checkbox")
                    txtProgramming.Visible = False
                    Me.Enabled = True
                    Exit Sub
                End If
                ' The ElseIf order sets priority if more than one box were ticked: 4K2USB3, then
                ' DVIUSB, VGA2USB3, SDI2USB3, SHARE1, SHARE2, SHARE2U and CAM300.
                If cbx4K2USB3.Checked = True Then
                    ProgramSPIImage(My.Settings.EEPROM4K2USB3Bin)
                ElseIf cbxDVIUSB.Checked = True Then
                    ProgramSPIImage(My.Settings.EEPROMDVIUSBBin)
                ElseIf cbxVGA2USB3.Checked = True Then
                    ProgramSPIImage(My.Settings.EEPROMVGA2USB3Bin)
                ElseIf cbxSDI2USB3.Checked = True Then
                    ProgramSPIImage(My.Settings.EEPROMSDI2USB3Bin)
                ElseIf cbxSHARE1.Checked = True Then
                    ProgramSPIImage(My.Settings.EEPROMShare1Bin)
                ElseIf cbxSHARE2.Checked = True Then
                    ProgramSPIImage(My.Settings.EEPROMShare2Bin)
                ElseIf cbxSHARE2U.Checked = True Then
                    ProgramSPIImage(My.Settings.EEPROMShare2UBin)
                ElseIf cbxCAM300.Checked = True Then
                    ProgramSPIImage(My.Settings.EEPROMCAM300Bin)
                Else
                End If
            End If
            txtProgramming.Visible = False
            Me.Enabled = True
        Catch Exp As Exception
            MsgBox(Exp.ToString)
            txtProgramming.Visible = False
            Me.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Opens the dialog on the current path and, on OK, stores the chosen .img path in the text box
    ''' and in My.Settings, saving at once so FastProgramEntireFlash and later sessions use it. The
    ''' next three handlers repeat this for their own text box and setting.
    ''' </summary>
    Private Sub btnFlashBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn4K2USB3BinBrowse.Click
        Dim fd As New OpenFileDialog
        fd.Title = "Select flash file to program"
        fd.Filter = "(*.img)|*.img"
        fd.FileName = txt4K2USB3Bin.Text()
        If fd.ShowDialog() = DialogResult.OK Then
            txt4K2USB3Bin.Text = fd.FileName
            My.Settings.EEPROM4K2USB3Bin = txt4K2USB3Bin.Text
            My.Settings.Save()
        End If
    End Sub
    Private Sub btnDVIUSBBinBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDVIUSBBinBrowse.Click
        Dim fd As New OpenFileDialog
        fd.Title = "Select flash file to program"
        fd.Filter = "(*.img)|*.img"
        fd.FileName = txtDVIUSBBin.Text()
        If fd.ShowDialog() = DialogResult.OK Then
            txtDVIUSBBin.Text = fd.FileName
            My.Settings.EEPROMDVIUSBBin = txtDVIUSBBin.Text
            My.Settings.Save()
        End If
    End Sub
    Private Sub btnVGA2USB3BinBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVGA2USB3BinBrowse.Click
        Dim fd As New OpenFileDialog
        fd.Title = "Select flash file to program"
        fd.Filter = "(*.img)|*.img"
        fd.FileName = txtVGA2USB3Bin.Text()
        If fd.ShowDialog() = DialogResult.OK Then
            txtVGA2USB3Bin.Text = fd.FileName
            My.Settings.EEPROMVGA2USB3Bin = txtVGA2USB3Bin.Text
            My.Settings.Save()
        End If
    End Sub
    Private Sub btnSDI2USB3BinBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSDI2USB3BinBrowse.Click
        Dim fd As New OpenFileDialog
        fd.Title = "Select flash file to program"
        fd.Filter = "(*.img)|*.img"
        fd.FileName = txtSDI2USB3Bin.Text()
        If fd.ShowDialog() = DialogResult.OK Then
            txtSDI2USB3Bin.Text = fd.FileName
            My.Settings.EEPROMSDI2USB3Bin = txtSDI2USB3Bin.Text
            My.Settings.Save()
        End If
    End Sub
    ''' <summary>
    ''' Ticking this box unticks the other seven. Unticking another box fires its handler, but that
    ''' handler acts only on being ticked, so the changes do not cascade. The next three handlers do
    ''' the same for their own box.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxVGA2USB3.CheckedChanged
        If cbxVGA2USB3.Checked Then
            cbxDVIUSB.Checked = False
            cbxSDI2USB3.Checked = False
            cbx4K2USB3.Checked = False
            cbxSHARE1.Checked = False
            cbxSHARE2.Checked = False
            cbxSHARE2U.Checked = False
            cbxCAM300.Checked = False
        End If
    End Sub
    Private Sub cbx4K2USB3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx4K2USB3.CheckedChanged
        If cbx4K2USB3.Checked Then
            cbxDVIUSB.Checked = False
            cbxSDI2USB3.Checked = False
            cbxVGA2USB3.Checked = False
            cbxSHARE1.Checked = False
            cbxSHARE2.Checked = False
            cbxSHARE2U.Checked = False
            cbxCAM300.Checked = False
        End If
    End Sub
    Private Sub cbxDVIUSB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxDVIUSB.CheckedChanged
        If cbxDVIUSB.Checked Then
            cbxVGA2USB3.Checked = False
            cbxSDI2USB3.Checked = False
            cbx4K2USB3.Checked = False
            cbxSHARE1.Checked = False
            cbxSHARE2.Checked = False
            cbxSHARE2U.Checked = False
            cbxCAM300.Checked = False
        End If
    End Sub
    Private Sub cbxSDI2USB3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSDI2USB3.CheckedChanged
        If cbxSDI2USB3.Checked Then
            cbxVGA2USB3.Checked = False
            cbxDVIUSB.Checked = False
            cbx4K2USB3.Checked = False
            cbxSHARE1.Checked = False
            cbxSHARE2.Checked = False
            cbxSHARE2U.Checked = False
            cbxCAM300.Checked = False
        End If
    End Sub

#Region "HDMI register exercice"
    ''' <summary>
    ''' These three handlers pass 1, 2 and 3 to SelectVideoInput, and only the number differs
    ''' between them.
    ''' </summary>
    Private Sub btnVGAInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SelectVideoInput(1)
    End Sub
    Private Sub btnCvbsInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SelectVideoInput(2)
    End Sub
    Private Sub btnHdmiInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SelectVideoInput(3)
    End Sub


    ''' <summary>
    ''' Reads offsets 0 through 255 of the I2C map picked in the GUI and writes one "offset : value"
    ''' line per offset to myarray.txt in the startup folder. For example, offset 26 holding 63
    ''' becomes "1A : 3F".
    ''' </summary>
    Private Sub btnDumpRegisters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDumpRegisters.Click
        txtHDMIRxValue.Text = ""
        Dim register As String = ""
        Dim mapAddress As Byte = 0
        Dim value As Byte = 0
        Dim Err As HIDCommand.ErrorCode
        Dim resultdump(256) As String
        ' The register text must pass hex-byte validation or the dump is cancelled before any
        ' read.
        If ValidateHexStringisByte(txtHDMIRxRegister.Text, register) = False Then
            MsgBox("Error The register must be a valid hexadecimal string from 0x00 to 0xFF")
            Exit Sub
        End If
        value = CByte("&H" & register)
        ' Each GetFX3I2CRegister call overwrites value, so the byte parsed from the register text
        ' is not what gets stored in the dump.
        mapAddress = GetGUISelectedHMDIRxMapAddress()
        For i As Integer = 0 To 255
            ' Each read stores its byte; the value box ends up showing the last ACKed read, and
            ' every failed read raises its own message box.
            Err = GetFX3I2CRegister(mapAddress, CByte(i), value)
            resultdump(i) = value
            If Err = HIDCommand.ErrorCode.HID_ACK Then
                txtHDMIRxValue.Text = String.Format("{0:X2}", value)
            Else
                MessageBoxHIDErrorCode(Err, FrmMain.RequestType.Unspecified)
            End If
        Next
        ' The array is declared with upper bound 256, so only indexes 0 to 255 are reformatted
        ' here from stored byte strings into hex pairs.
        For i As Integer = 0 To 255
            resultdump(i) = String.Format("{0:X2} : {1:X2}", i, CByte(resultdump(i)))
        Next
        Dim path As String = Application.StartupPath & "\myarray.txt"

        System.IO.File.WriteAllLines(path, resultdump)

    End Sub

#End Region


End Class
