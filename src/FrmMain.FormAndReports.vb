' Lets the main form exchange raw HID reports with a device and manage the form's lifetime:
' startup, login gating, layout, device notifications and shutdown. Button clicks go through
' WriteToDevice or ReadFromDevice, which detect the HID on first use, then hand off to SendReports
' or ReceivedReports to build or read a report and log its bytes. The myDeviceDetected flag is
' shared state: DeviceHasChanged clears it so the next transfer runs FindTheHid again. Startup
' must run before any transfer, because it creates MyHid, the read-timeout timer and
' CommandBuilder. Shutdown closes communications and stops device notifications; it runs on
' disconnect and after the form has closed.
Imports System
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Timers
Imports CyUSB
Imports Microsoft.Win32.SafeHandles
Imports VBLibraries.Utils

Partial Friend Class FrmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Clears myDeviceDetected so the next WriteToDevice or ReadFromDevice calls FindTheHid again.
	''' Any error from unregistering the notification handle is swallowed, so the flag is still
	''' reset.
	''' </summary>
	Private Sub DeviceHasChanged()
		Try
			' No device has been found yet or the device has been changed by editing the Vendor ID
			' or Product ID in the text boxes.
			
			' Unregister for device notifications.
			Try
				MyDeviceManagement.StopReceivingDeviceNotifications(deviceNotificationHandle)
			Catch ex As Exception
			End Try
			myDeviceDetected = False
			
		Catch ex As Exception
			DisplayException(Name, ex)
			Throw
		End Try
	End Sub
	'=================================================================================
	' Sends an Output report.
	'=================================================================================
	Private Sub SendReports()
		
		Dim index As Integer
		
		Dim sIndex As String
		
		' Starts as Nothing; Array.Resize creates it once the report length is known.
		Dim outputReportBuffer() As Byte = Nothing
		
        Dim success As Boolean
		
		Try
			' The OUT report is optional if you're only receiving data from the device.
			
			success = False
			
			' Don't attempt to send a report if the device isn't detected or if the system doesn't allow access to the device.
			If (Not hidHandle.IsInvalid) Then
				
				' A length of zero means the device has no Output report, so nothing is built or
				' sent.
				If (MyHid.Capabilities.OutputReportByteLength > 0) Then
					
					' Set the size of the Output report buffer.
					Array.Resize(outputReportBuffer, CInt(MyHid.Capabilities.OutputReportByteLength))
					
					' Store the report ID in the first byte of the buffer:
					outputReportBuffer(0) = 0
					
					' Spaces are removed so input such as "01 A2 FF" is parsed as one hex string.
					Dim txtHexString As String
                    txtHexString = BaseUtility.RemoveSpace(txtSendBytes.Text)
					
                    Dim bLength As Integer

                    ' Exit Sub runs before anything is written, so invalid text sends nothing.
                    If Not BaseUtility.IsHexadecimalString(txtHexString.ToUpper) Then
                        MsgBox("Invalid hexadecimal string")
                        Exit Sub
                    End If

                    Dim bValue() As Byte = BaseUtility.Convert.StringOfHexToByteArray(txtHexString.ToUpper)
                    ' Byte 0 holds the report ID, so at most Length-1 payload bytes fit. With a
                    ' 65-byte report and 3 parsed bytes, bLength is 3; bytes 4 to 64 stay zero.
                    ' Longer input is cut off after 64 bytes.
                    bLength = outputReportBuffer.Length - 1
                    If bValue.Length < bLength Then bLength = bValue.Length

                    Array.Copy(bValue, 0, outputReportBuffer, 1, bLength)

					' Write a report to the device.
                    If (fileStreamdevicedata.CanWrite) Then
                        ' The whole fixed-length buffer is always written, whatever payload length
                        ' was entered.
                        fileStreamdevicedata.Write(outputReportBuffer, 0, outputReportBuffer.Length)
                        success = True
                    Else
                        AddStringToLog1("The attempt to read an Input report has failed.", Color.Black)
                    End If
					
					If (success = True) Then
						
						Dim stringToPrint As String
						Dim debugStringToPrint As Boolean
						
						' Display the report data.
						debugStringToPrint = False
						
						stringToPrint = "[TX]:"
						
						' Display the data.
                        For index = 1 To UBound(outputReportBuffer, 1)
                            sIndex = String.Format("{0:X2}", outputReportBuffer(index))
                            stringToPrint = stringToPrint + " " + sIndex
                        Next
						
						AddStringToLog1(stringToPrint, Color.Red)
						
					Else
						AddStringToLog1("The attempt to write an Output report failed.", Color.Black)
					End If
				Else
					AddStringToLog1("The HID doesn't have an Output report.", Color.Black)
				End If
				' Success is reset so the flag never carries over between branches.
				success = False
			Else
				AddStringToLog1("Invalid handle. The device is probably a system mouse or keyboard.", Color.Black)
				AddStringToLog1("No attempt to write an Output report or read an Input report was made.", Color.Black)
			End If
		Catch ex As Exception
			DisplayException(Name, ex)
			Throw
		End Try
	End Sub
	'=================================================================================
	' Receives an Input report.
	'=================================================================================
	Private Sub ReceivedReports()
		
		Dim index As Integer
        Dim sIndex As String
        Dim inputReportBufferManaged() As Byte = Nothing
        Dim inputReportBuffer() As Byte = Nothing

        Dim success As Boolean

        Try
            ' The IN report is optional if you're only sending data to the device.

            success = False

            ' Don't attempt to send a report if the device isn't detected or if the system doesn't allow access to the device.
            If (Not hidHandle.IsInvalid) Then

                success = False

                If (MyHid.Capabilities.InputReportByteLength > 0) Then

                    ' Set the size of the Input report buffer.
                    Array.Resize(inputReportBufferManaged, CInt(MyHid.Capabilities.InputReportByteLength))
                    ' Reads the Input report with a control transfer through MyHid rather than the
                    ' file stream, so this path does not use tmrReadTimeout or GetInputReportData.
                    success = MyHid.GetInputReportViaControlTransfer(hidHandle, inputReportBufferManaged)

                    ' Display the report data.
                    If (success = True) Then

                        Dim stringToPrint As String
                        Dim debugStringToPrint As Boolean

                        debugStringToPrint = False

                        stringToPrint = "[RX]:"

                        ' Display the data.
                        ' The first byte is the report ID.
                        For index = 1 To UBound(inputReportBufferManaged, 1)
                            sIndex = String.Format("{0:X2} ", inputReportBufferManaged(index))
                            stringToPrint = stringToPrint + " " + sIndex
                        Next

                        AddStringToLog1(stringToPrint, Color.Blue)

                    Else
                        AddStringToLog1("The attempt to read an Input report has failed.", Color.Black)
                    End If
                Else
                    AddStringToLog1("No attempt to read an Input report was made.", Color.Black)
                    AddStringToLog1("The HID doesn't have an Input report.", Color.Black)
                End If
            Else
                AddStringToLog1("Invalid handle. The device is probably a system mouse or keyboard.", Color.Black)
                AddStringToLog1("No attempt to write an Output report or read an Input report was made.", Color.Black)
            End If

        Catch ex As Exception
            DisplayException(Name, ex)
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Raised after FormClosing, so the timers and graphs are already stopped when Shutdown closes
    ''' the device.
    ''' </summary>
    Private Sub frmMain_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed

        Try
            Shutdown()
        Catch ex As Exception
            DisplayException(Name, ex)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Any device attach or removal reported by CyUSB rebuilds the device list.
    ''' </summary>
    Private Sub usbDevices_DeviceRemoved(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim ee As CyUSB.USBEventArgs = e
        RefreshCyUSBDeviceList()
    End Sub
    Private Sub usbDevices_DeviceAdded(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim ee As CyUSB.USBEventArgs = e
        RefreshCyUSBDeviceList()
    End Sub
    ''' <summary>
    ''' The timers are disabled first, so no further ticks are raised while each capture graph is
    ''' stopped and its interfaces are released. KillTheGraph then runs last.
    ''' </summary>
    Private Sub FrmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Timer1.Enabled = False
        Timer2.Enabled = False
        Timer3.Enabled = False

        If Not graph1 Is Nothing Then
            graph1.Play(False)
            graph1.closeinterfaces()
        End If

        If Not graph2 Is Nothing Then
            graph2.Play(False)
            graph2.closeinterfaces()
        End If

        If Not graphAudio Is Nothing Then
            graphAudio.Play(False)
            graphAudio.closeinterfaces()
        End If

        KillTheGraph()

    End Sub
    ''' <summary>
    ''' Centres on the parent's client area in screen coordinates, or, with no parent, on the
    ''' working area of the screen that holds the form's current location. Example: a 1920x1040
    ''' working area at the origin and an 800x600 form give X = 560 and Y = 220. Integer division
    ''' (\) drops odd half-pixels.
    ''' </summary>
    Public Shared Sub CenterForm(ByVal frm As Form, Optional ByVal parent As Form = Nothing)

        Dim rBounds As Rectangle
        If parent IsNot Nothing Then
            rBounds = parent.RectangleToScreen(parent.ClientRectangle)
        Else
            rBounds = Screen.FromPoint(frm.Location).WorkingArea
        End If
        Dim X As New Object, Y As New Object
        X = rBounds.Left + (rBounds.Width - frm.Width) \ 2
        Y = rBounds.Top + (rBounds.Height - frm.Height) \ 2
        frm.Location = New Point(X, Y)
    End Sub

    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            Dim loginres As String = ""

            Dim objfrmLogin As New frmLogin

            ' The login form is shown only when the MAC address found for the configured server IP
            ' does not match SERVER_MAC.
            If GetMac(My.Settings.ServerIP) <> SERVER_MAC Then
                Me.Hide()
                objfrmLogin.Show()

                CenterForm(objfrmLogin)
                ' Polls the login form, pumping messages with DoEvents so it stays responsive,
                ' until GetSerialNumber returns SOFT_PW. Cancelling closes both forms and leaves
                ' Load early, so Startup never runs.
                While loginres <> SOFT_PW
                    My.Application.DoEvents()
                    loginres = objfrmLogin.GetSerialNumber
                    If objfrmLogin.GetCancelEvent Then
                        objfrmLogin.Close()

                        Me.Close()
                        Exit Sub
                    End If

                End While
                objfrmLogin.Close()
            End If


            Me.Opacity = 100
            Me.Show()

            ' Publishes this instance through FrmMy so other code can reach the form.
            FrmMy = Me

            ' The title shows the assembly name and Major.Minor.Build. The revision number is left
            ' out.
            Me.Text = My.Application.Info.AssemblyName + String.Format(" (Version {0}.{1}.{2})", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)

            ' Startup creates MyHid and fills the combo boxes before Timer1 and Timer3 are
            ' enabled.
            Startup()
            Timer1.Enabled = True
            Timer3.Enabled = True
            ' The class GUID is set before the USBDeviceList is built, so enumeration uses it.
            CyUSB.CyConst.SetClassGuid("{CDBF8987-75F1-468e-8217-97197F88F773}")
            usbDevices = New USBDeviceList(CyUSB.CyConst.DEVICES_CYUSB)
            ' From here on, attach and removal events from the list trigger
            ' RefreshCyUSBDeviceList.
            AddHandler usbDevices.DeviceAttached, AddressOf usbDevices_DeviceAdded
            AddHandler usbDevices.DeviceRemoved, AddressOf usbDevices_DeviceRemoved

            txtFX3Firmware.Text = My.Settings.EEPROMFX3
            txtFPGABitstream.Text = My.Settings.EEPROMFPGA
            txtEDIDBin.Text = My.Settings.EEPROMEDID

            RefreshCyUSBDeviceList()

            ListVideoCaptureDeviceInCombobox()
            ListVideoCaptureDeviceInCombobox2()
            ListAudioCaptureDeviceInCombobox()
            ListAudioRendererInCombobox()

            ' Every PHY error and link counter label starts at 0. Shutdown resets the same set.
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

            txtFX3Firmware.Text = My.Settings.EEPROMFX3
            txtFPGABitstream.Text = My.Settings.EEPROMFPGA
            txtEDIDBin.Text = My.Settings.EEPROMEDID

            ' Each EEPROM image path text box is restored from its saved setting.
            txt4K2USB3Bin.Text = My.Settings.EEPROM4K2USB3Bin
            txtDVIUSBBin.Text = My.Settings.EEPROMDVIUSBBin
            txtVGA2USB3Bin.Text = My.Settings.EEPROMVGA2USB3Bin
            txtSDI2USB3Bin.Text = My.Settings.EEPROMSDI2USB3Bin
            txtShare1Bin.Text = My.Settings.EEPROMShare1Bin
            txtShare2Bin.Text = My.Settings.EEPROMShare2Bin
            txtShare2UBin.Text = My.Settings.EEPROMShare2UBin
            txtCAM300Bin.Text = My.Settings.EEPROMCAM300Bin


            If Not graph1 Is Nothing Then
                graph1.VideoWindowResized(pbxCapture.Location.X, pbxCapture.Location.Y, pbxCapture.ClientSize.Width, pbxCapture.ClientSize.Height)
            End If
            ' GroupBox16 takes the left half of the area to the right of a 154-pixel strip.
            ' GroupBox5 takes the right half. With a form width of 1354, each is 600 wide and
            ' GroupBox5 starts at x = 754. Both end 10 pixels above btnPlay.
            GroupBox16.Location = New System.Drawing.Point(154, 0)
            ' The division (/) gives a Double, which is rounded to Integer on assignment. With a
            ' form width of 1355, 600.5 rounds to 600, because halves round to the even number.
            GroupBox16.Width = (Me.Size.Width - 154) / 2
            GroupBox16.Height = btnPlay.Location.Y - 10

            If Not graph2 Is Nothing Then
                graph2.VideoWindowResized(pbxCapture2.Location.X, pbxCapture2.Location.Y, pbxCapture2.ClientSize.Width, pbxCapture2.ClientSize.Height)
            End If

            GroupBox5.Location = New System.Drawing.Point(154 + (Me.Size.Width - 154) / 2, 0)
            GroupBox5.Width = (Me.Size.Width - 154) / 2
            GroupBox5.Height = btnPlay.Location.Y - 10

            ' Prevent the user from sending reports until the device has successfully been detected.
            EnableControl(False)

        Catch ex As Exception
            ' Unlike most handlers here, this one does not rethrow, so the form stays open after a
            ' load error is shown.
            DisplayException(Name, ex)
        End Try
    End Sub
	
	'=================================================================================
	' Gets the size of the input buffer in number of input reports.
	'=================================================================================
	Private Sub GetInputReportBufferSize()
		
		Dim numberOfInputBuffers As Integer
		Try
			' The buffer count comes back through the out parameter into a local and is not kept.
			MyHid.GetNumberOfInputBuffers(hidHandle, numberOfInputBuffers)
			
		Catch ex As Exception
			DisplayException(Name, ex)
			Throw
		End Try
    End Sub
    '=================================================================================
    ' Gets an Input report.
    ' The report is requested asynchronously. Results returned to GetInputReportData.
    '=================================================================================

    Private Sub GetInputReportData(ByVal ar As IAsyncResult)
        Dim i As Integer
        Dim sIndex As String
        Dim inputReportBuffer() As Byte = Nothing

        Try

            inputReportBuffer = ar.AsyncState
            fileStreamdevicedata.EndRead(ar)

            ' The read finished, so the 5-second timeout timer is stopped before OnReadTimeout can
            ' fire.
            tmrReadTimeout.Stop()

            If (ar.IsCompleted) Then

                AddStringToLog1("An Input report has been read.", Color.Black)
                AddStringToLog1(" Input Report ID: " + String.Format("{0:X2} ", inputReportBuffer(0)), Color.Black)

                ' Display the report data. Skip the report ID in byte 0.
                ' Start the display at i = 1.
                ' Assumes the Input report is the same size as the buffer.
                Dim stringToPrint As String

                stringToPrint = "[RX]:"

                For i = 1 To UBound(inputReportBuffer, 1)
                    sIndex = String.Format("{0:X2} ", inputReportBuffer(i))
                    stringToPrint = stringToPrint + " " + sIndex
                Next

                AddStringToLog1(stringToPrint, Color.Blue)

            Else
                AddStringToLog1("The attempt to read an Input report has failed.", Color.Black)
                Debug.Write("The attempt to read an Input report has failed")
            End If

            ' Clearing this flag allows another asynchronous read to be started.
            transferInProgress = False

        Catch ex As Exception
            DisplayException(Name, ex)
            Throw
        End Try
    End Sub
    '=================================================================================
    ' Initializes controls and displays instructions in the form's edit box.
    '=================================================================================

    Private Sub InitializeDisplay()
        Try

            ' If this is Windows XP or later, force input/output reports.

            If (Not MyHid.IsWindowsXpOrLater()) Then
                AddStringToLog1("OOops We cannot force input and output reports", Color.Black)
            End If

            AddStringToLog1("***************************************************************************************", Color.Black)
            AddStringToLog1("For a more detailed event log, view debug statements in Visual Studio's Output window:", Color.Black)
            AddStringToLog1("Click Build > Configuration Manager > Active Solution Configuration > Debug > Close.", Color.Black)
            AddStringToLog1("Then click View > Output.", Color.Black)
            AddStringToLog1("***************************************************************************************", Color.Black)


            ' Both register-map lists begin at the "IO" entry. The second list adds five more
            ' maps.
            cbxHDMIRxMap.Items.Clear()
            cbxHDMIRxMap.Items.Add("IO")
            cbxHDMIRxMap.Items.Add("CEC")
            cbxHDMIRxMap.Items.Add("Infoframe")
            cbxHDMIRxMap.Items.Add("DPLL")
            cbxHDMIRxMap.Items.Add("KSV")
            cbxHDMIRxMap.Items.Add("EDID")
            cbxHDMIRxMap.Items.Add("HDMI")
            cbxHDMIRxMap.Items.Add("CP")
            cbxHDMIRxMap.SelectedIndex = 0

            cbxHDMIRxMap2.Items.Clear()
            cbxHDMIRxMap2.Items.Add("IO")
            cbxHDMIRxMap2.Items.Add("CEC")
            cbxHDMIRxMap2.Items.Add("Infoframe")
            cbxHDMIRxMap2.Items.Add("DPLL")
            cbxHDMIRxMap2.Items.Add("KSV")
            cbxHDMIRxMap2.Items.Add("EDID")
            cbxHDMIRxMap2.Items.Add("HDMI")
            cbxHDMIRxMap2.Items.Add("CP")
            cbxHDMIRxMap2.Items.Add("SDP")
            cbxHDMIRxMap2.Items.Add("SDPIO")
            cbxHDMIRxMap2.Items.Add("AVLINK")
            cbxHDMIRxMap2.Items.Add("AFE")
            cbxHDMIRxMap2.Items.Add("VDP")
            cbxHDMIRxMap2.SelectedIndex = 0

        Catch ex As Exception
            DisplayException(Name, ex)
            Throw
        End Try
    End Sub


    Private Sub RefreshHDMIIOMap()

    End Sub
	
	''' <summary>
	''' Detects the HID only when it is not already known, then sends the report typed in
	''' txtSendBytes.
	''' </summary>
	Private Sub WriteToDevice()
		
		DebugWriteLine("")
		DebugWriteLine("***** HID Test Report *****")
		DebugWriteLine(CStr(Today) + ": " + CStr(TimeOfDay))
		
		Try
			' Find the HID.
			If (Not myDeviceDetected) Then
				myDeviceDetected = FindTheHid(False)
			End If
			
			If (myDeviceDetected) Then
                SendReports()
            End If
				
		Catch ex As Exception
			DisplayException(Name, ex)
			Throw
		End Try
	End Sub
	
	'=================================================================================
	' Receives reports when clicked.
	'=================================================================================
	Private Sub ReadFromDevice()
		
		DebugWriteLine("")
		DebugWriteLine("***** HID Test Report *****")
		DebugWriteLine(CStr(Today) + ": " + CStr(TimeOfDay))
		
		Try
			' Find the HID.
			If (Not myDeviceDetected) Then
				myDeviceDetected = FindTheHid(False)
			End If
			
			If (myDeviceDetected) Then
                ReceivedReports()
            End If
				
		Catch ex As Exception
			DisplayException(Name, ex)
			Throw
		End Try
    End Sub
    ''' <summary>
    ''' Closes the device handles, puts every status label back in its disconnected state, stops
    ''' device notifications and disables the report controls. It runs both on disconnect and after
    ''' the form closes.
    ''' </summary>
    Private Sub Shutdown()
        Try

            ' Close open handles to the device and unregister for device notifications.

            CloseCommunications()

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

            MyDeviceManagement.StopReceivingDeviceNotifications(deviceNotificationHandle)

            ' Prevent the user from sending reports until the device has been detected and access has been obtained.
            EnableControl(False)

        Catch ex As Exception
            DisplayException(Name, ex)
            Throw
        End Try
    End Sub
	
	''' <summary>
	''' Creates the Hid helper, fills the display, and prepares a stopped 5-second read-timeout
	''' timer. Setting SynchronizingObject to the form makes OnReadTimeout run on the UI thread.
	''' </summary>
	Private Sub Startup()
		Try
			' Make instance of the class HID:
			
			MyHid = New Hid
			
			' Initialize the form controls and display messages.
			InitializeDisplay()
			
			' Create a new timer for the Input report's read timeout.
			tmrReadTimeout = New System.Timers.Timer(5000) ' (5 second timeout)
			AddHandler tmrReadTimeout.Elapsed, AddressOf OnReadTimeout
			tmrReadTimeout.SynchronizingObject = Me ' Synchronize on the form so the timer events
			' go on the same thread they are created on (form thread).
			tmrReadTimeout.Stop() ' Stop the timer until an Input report is requested from the device.

            CommandBuilder = New HIDCommand

        Catch ex As Exception
            DisplayException(Name, ex)
            Throw
        End Try
    End Sub
	
	
	
	''' <summary>
	''' Editing the product or vendor ID forces the device to be detected again on the next
	''' transfer.
	''' </summary>
	Private Sub txtProductID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Try
			
			DeviceHasChanged()
			
		Catch ex As Exception
			DisplayException(Name, ex)
			Throw
		End Try
    End Sub
    Private Sub txtVendorID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try

            DeviceHasChanged()

        Catch ex As Exception
            DisplayException(Name, ex)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Messages with &amp;H219 go to OnDeviceChange. Every message is also passed to graph1.Notify
    ''' when a graph exists, and then to the base WndProc. Any exception is swallowed so message
    ''' handling goes on.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Try

            ' The OnDeviceChange routine processes WM_DEVICECHANGE messages.

            If (m.Msg = &H219) Then
                OnDeviceChange(m)
            End If

            If (Not graph1 Is Nothing) Then graph1.Notify(m)

            MyBase.WndProc(m)

        Catch
            ' Catch and ignore errors that occur when running in debug mode.
        End Try
    End Sub

    '=================================================================================
    ' General error handler for debugging.
    '=================================================================================
    Public Shared Sub DisplayException(ByVal moduleName As String, ByVal e As System.Exception)

        Dim message As String

        message = "Exception: " + e.Message + ControlChars.CrLf + "Module: " + moduleName + ControlChars.CrLf + "Method: " + e.TargetSite.Name
        Dim caption As String = "Unexpected Exception"
        MessageBox.Show(message, caption, MessageBoxButtons.OK)

        Debug.Write(message)

    End Sub
    '=================================================================================
    ' Creates an Output report and writes to the device.
    '=================================================================================
    Private Sub btnSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Try
            EnableControl(False)
            WriteToDevice()

        Catch ex As Exception
            DisplayException(Name, ex)
            Throw
        Finally
            EnableControl(True)

        End Try
    End Sub

    '=================================================================================
    ' Gets reports when clicked.
    '=================================================================================
    Private Sub btnReceive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReceive.Click
        Try

            EnableControl(False)
            ReadFromDevice()


        Catch ex As Exception
            DisplayException(Name, ex)
            Throw
        Finally

            EnableControl(True)

        End Try
    End Sub

    ''' <summary>
    ''' Timer2 and Timer4 are stopped before Shutdown, and auto-connect is unchecked.
    ''' </summary>
    Private Sub btnDisconnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDisconnect.Click
        Try

            Timer2.Enabled = False
            Timer4.Enabled = False

            Shutdown()

            cbxAutoConnect.Checked = False
        Catch ex As Exception
            DisplayException(Name, ex)
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Overload for code callers: it sends a given byte array and returns True only after the write
    ''' succeeds. Nothing or an empty array returns False before the handle is checked. Payload
    ''' truncation and zero padding work the same way as in the form-driven SendReports.
    ''' </summary>
    Private Function SendReports(ByVal ReportByte As Byte()) As Boolean

        Dim index As Integer
        Dim sIndex As String
        Dim outputReportBuffer() As Byte = Nothing
        Dim success As Boolean = Nothing

        Try
            ' The OUT report is optional if you're only sending data to the device.

            success = False
            If ReportByte Is Nothing OrElse ReportByte.Length < 1 Then Return False

            ' Don't attempt to send a report if the device isn't detected or if the system doesn't allow access to the device.
            If (Not hidHandle.IsInvalid) Then

                If (MyHid.Capabilities.OutputReportByteLength > 0) Then

                    ' Set the size of the Output report buffer.
                    Array.Resize(outputReportBuffer, CInt(MyHid.Capabilities.OutputReportByteLength))
                    ' Store the report ID in the first byte of the buffer:
                    outputReportBuffer(0) = 0
                    Dim bLength As Integer
                    bLength = outputReportBuffer.Length - 1
                    ' Copy the data to send to the HID:
                    If ReportByte.Length < bLength Then bLength = ReportByte.Length
                    Array.Copy(ReportByte, 0, outputReportBuffer, 1, bLength)

                    ' Write a report to the device.
                    If (fileStreamdevicedata.CanWrite) Then
                        ' A failed Write is caught here and reported as a False result instead of
                        ' an exception.
                        Try
                            fileStreamdevicedata.Write(outputReportBuffer, 0, outputReportBuffer.Length)
                            success = True
                        Catch ex As Exception
                            success = False
                        End Try

                    Else
                        ' When the stream can't be written, communications are closed, so the next
                        ' transfer must connect again.
                        CloseCommunications()
                        AddStringToLog1("The attempt to read an Input report has failed.", Color.Black)
                    End If

                    If (success = True) Then

                        Dim stringToPrint As String
                        ' Build the report data text.
                        ' Skip the report ID in byte 0 by starting at i = 1.

                        stringToPrint = "[TX]:"

                        ' Display the data.
                        For index = 1 To UBound(outputReportBuffer, 1)

                            sIndex = String.Format("{0:X2}", outputReportBuffer(index))
                            stringToPrint = stringToPrint + " " + sIndex
                        Next

                        Return True
                    Else
                        AddStringToLog1("The attempt to write an Output report failed.", Color.Black)
                    End If
                Else
                    AddStringToLog1("The HID doesn't have an Output report.", Color.Black)
                End If
                success = False
            Else
                AddStringToLog1("Invalid handle. The device is probably a system mouse or keyboard.", Color.Black)
                AddStringToLog1("No attempt to write an Output report or read an Input report was made.", Color.Black)
            End If
            Return False
        Catch ex As Exception
            DisplayException(Name, ex)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Answer is set to Nothing before anything else, so callers see Nothing whenever False is
    ''' returned.
    ''' </summary>
    Private Function ReadFromDevice(ByRef Answer As Byte()) As Boolean

        DebugWriteLine("")
        DebugWriteLine("***** HID Test Report *****")
        DebugWriteLine(CStr(Today) + ": " + CStr(TimeOfDay))
        Answer = Nothing

        Try

            ' Find the HID.
            If (Not myDeviceDetected) Then
                myDeviceDetected = FindTheHid(False)
            End If

            If (myDeviceDetected) Then
                Return ReceivedReports(Answer)
            End If
            Return False
        Catch ex As Exception
            DisplayException(Name, ex)
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads one Input report by control transfer and returns its payload without the report ID
    ''' byte. With a 65-byte Input report, Answer holds 64 bytes.
    ''' </summary>
    Private Function ReceivedReports(ByRef Answer As Byte()) As Boolean

        Dim index As Integer
        Dim sIndex As String
        Dim inputReportBufferManaged() As Byte = Nothing
        Dim success As Boolean

        Try

            ' The IN report is optional if you're only sending data to the device.

            success = False
            Answer = Nothing

            ' Don't attempt to send a report if the device isn't detected or if the system doesn't allow access to the device.
            If (Not hidHandle.IsInvalid) Then

                success = False

                If (MyHid.Capabilities.InputReportByteLength > 0) Then

                    ' Set the size of the Input report buffer.
                    Array.Resize(inputReportBufferManaged, CInt(MyHid.Capabilities.InputReportByteLength))
                    success = MyHid.GetInputReportViaControlTransfer(hidHandle, inputReportBufferManaged)

                    ' Display the report data.
                    If (success = True) Then

                        Dim stringToPrint As String
                        Dim sendDataLen As Integer
                        Dim debugStringToPrint As Boolean

                        debugStringToPrint = False

                        stringToPrint = "[RX]:"

                        ' Display the data.
                        ' The first byte is the report ID.
                        For index = 1 To UBound(inputReportBufferManaged, 1)
                            sIndex = String.Format("{0:X2} ", inputReportBufferManaged(index))
                            stringToPrint = stringToPrint + " " + sIndex
                        Next
                        sendDataLen = inputReportBufferManaged.Length - 1
                        ' A report length of 1 gives an upper bound of -1, so Answer becomes an
                        ' empty array instead of Nothing.
                        ReDim Answer(0 To sendDataLen - 1)
                        System.Array.Copy(inputReportBufferManaged, 1, Answer, 0, sendDataLen)
                        Return True

                    Else
                        AddStringToLog1("The attempt to read an Input report has failed.", Color.Black)
                    End If
                Else
                    AddStringToLog1("No attempt to read an Input report was made.", Color.Black)
                    AddStringToLog1("The HID doesn't have an Input report.", Color.Black)
                End If
            Else
                AddStringToLog1("Invalid handle. The device is probably a system mouse or keyboard.", Color.Black)
                AddStringToLog1("No attempt to write an Output report or read an Input report was made.", Color.Black)
            End If
            Return False
        Catch ex As Exception
            DisplayException(Name, ex)
            Throw
        End Try
    End Function


End Class
