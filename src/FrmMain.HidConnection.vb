Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.IO
Imports System.Timers
Imports Microsoft.Win32.SafeHandles
Imports System.Drawing.Imaging

Imports USB3Debugger.GENIE1080P
Imports VBLibraries.Utils

Imports DirectShowLib
Imports System.Reflection

Partial Class FrmMain
    Inherits System.Windows.Forms.Form

#Region " Form Thread control declarations"

    Private WithEvents graph1 As DSVideoGraph
    Private WithEvents graph2 As DSVideoGraph
    Private WithEvents graphAudio As DSAudioGraph
    Private WithEvents form1 As frmVideo
    Private WithEvents form2 As frmVideo

    Private Sub AddStringToLog1(ByVal Line As String, ByVal Color As Color)
        Try
            If EnableLog = True Then
                If (RichTextBox1.InvokeRequired = False) Then
                    With RichTextBox1
                        ' The whole log is cleared, not trimmed. The check runs before appending,
                        ' so the text can pass 50000 by one entry. At 49,990 characters a
                        ' 40-character entry is still appended, and the next call clears
                        ' everything.
                        If Len(.Text) > 50000 Then
                            .Text = ""
                        End If

                        ' Moving the caret to the end makes the entry append, whatever the user
                        ' has selected in the box.
                        .SelectionStart = Len(.Text)

                        .SelectionFont = New Font(RichTextBox1.Font.FontFamily, RichTextBox1.Font.Size, FontStyle.Bold)
                        .SelectionColor = Color.Black

                        .SelectedText = BaseUtility.Time.DisplayComputerTime() & ": "

                        ' The caret is moved to the end again so the regular font and the caller's
                        ' color apply only to the message, not to the timestamp.
                        .SelectionStart = Len(.Text)

                        .SelectionColor = Color
                        .SelectionFont = New Font(RichTextBox1.Font.FontFamily, RichTextBox1.Font.Size, FontStyle.Regular)

                        .SelectedText = Line & vbCrLf

                        .ScrollToCaret()
                    End With
                Else
                    ' BeginInvoke returns at once. Entries posted from other threads are shown
                    ' later, in the order they were posted, and EnableLog is read on the calling
                    ' thread.
                    RichTextBox1.BeginInvoke(New AddStringToLog1Delegate(AddressOf AddStringToLog1), New Object() {Line, Color})
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Private Sub AddStringToLogProg(ByVal Line As String, ByVal Color As Color)
        Try
            If EnableLog = True Then

                If (rtbTerminal.InvokeRequired = False) Then
                    With rtbTerminal
                        ' The terminal log follows the same 50000-character clear rule as the main
                        ' log.
                        If Len(.Text) > 50000 Then
                            .Text = ""
                        End If

                        .SelectionStart = Len(.Text)

                        .SelectionFont = New Font(rtbTerminal.Font.FontFamily, rtbTerminal.Font.Size, FontStyle.Bold)
                        .SelectionColor = Color.Black

                        .SelectedText = BaseUtility.Time.DisplayComputerTime() & ": "

                        .SelectionStart = Len(.Text)

                        .SelectionColor = Color
                        .SelectionFont = New Font(rtbTerminal.Font.FontFamily, rtbTerminal.Font.Size, FontStyle.Regular)

                        .SelectedText = Line & vbCrLf

                        .ScrollToCaret()
                    End With
                Else
                    ' This queues the call on the terminal box's UI thread and returns without
                    ' waiting.
                    rtbTerminal.BeginInvoke(New AddStringToLog1Delegate(AddressOf AddStringToLogProg), New Object() {Line, Color})
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Private Sub AddSerialToLog1(ByVal Line As String, ByVal Color As Color)
        Try
            If EnableLog = True Then
                If (RichTextBox1.InvokeRequired = False) Then
                    With RichTextBox1
                        ' The same 50000-character clear rule applies to serial output.
                        If Len(.Text) > 50000 Then
                            .Text = ""
                        End If

                        .SelectionStart = Len(.Text)

                        .SelectionFont = New Font(RichTextBox1.Font.FontFamily, RichTextBox1.Font.Size, FontStyle.Bold)
                        .SelectionColor = Color.Black

                        ' The bold black selection set above inserts nothing. It is replaced here
                        ' before any text is written.
                        .SelectionStart = Len(.Text)

                        .SelectionColor = Color
                        .SelectionFont = New Font(RichTextBox1.Font.FontFamily, RichTextBox1.Font.Size, FontStyle.Regular)

                        ' No timestamp and no line break are added, so serial chunks join exactly
                        ' as received.
                        .SelectedText = Line

                        .ScrollToCaret()
                    End With
                Else
                    ' This queues the call on the log box's UI thread and returns without waiting.
                    RichTextBox1.BeginInvoke(New AddStringToLog1Delegate(AddressOf AddSerialToLog1), New Object() {Line, Color})
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    'This delegate enables calls to Form controls from a thread other than the Windows UI thread.
    Private Sub enableButton(ByVal [Button] As Button, ByVal Enable As Boolean)
        Try
            'InvokeRequired compares the thread that called the delegate
            '  to the thread that created the control.
            'if they are different, than that means that the control was called 
            'from a different thread than the UI, and InvokeRequired will return true.

            If Not [Button] Is Nothing AndAlso Not [Button].InvokeRequired Then
                ' Only the UI thread sets Enabled; calls from other threads are posted back
                ' through BeginInvoke.
                [Button].Enabled = Enable
            Else
                [Button].BeginInvoke(New enableButtonDelegate(AddressOf enableButton), New Object() {[Button], Enable})
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    'This delegate enables calls to Form controls from a thread other than the Windows UI thread.
    Private Sub enableComboBox(ByVal [cbx] As ComboBox, ByVal Enable As Boolean)
        Try
            'InvokeRequired compares the thread that called the delegate
            '  to the thread that created the control.
            'if they are different, than that means that the control was called 
            'from a different thread than the UI, and InvokeRequired will return true.

            If Not [cbx] Is Nothing AndAlso Not [cbx].InvokeRequired Then
                [cbx].Enabled = Enable
            Else
                [cbx].BeginInvoke(New enableComboBOxDelegate(AddressOf enableComboBox), New Object() {[cbx], Enable})
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    'This delegate enables calls to Form controls from a thread other than the Windows UI thread.
    Private Sub enableCheckBox(ByVal [cbx] As CheckBox, ByVal Enable As Boolean)
        Try
            'InvokeRequired compares the thread that called the delegate
            '  to the thread that created the control.
            'if they are different, than that means that the control was called 
            'from a different thread than the UI, and InvokeRequired will return true.

            If Not [cbx] Is Nothing AndAlso Not [cbx].InvokeRequired Then
                [cbx].Enabled = Enable
            Else
                [cbx].BeginInvoke(New enableCheckboxDelegate(AddressOf enableCheckBox), New Object() {[cbx], Enable})
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

#End Region


    '-----------------Timers-------------------------------------------

#Region "Timers"

    ''' OnReadTimeout

    ''' 
    ''' <summary>

    ''' Timeout for a response to a request to the device

    ''' </summary>

    Private Sub OnReadTimeout(ByVal source As Object, ByVal e As ElapsedEventArgs)

        ' This handler takes a System.Timers event; both the log and the control updates marshal
        ' to the UI thread.
        AddStringToLog1("The attempt to read a report timed out.", Color.Black)

        ' This also disables the controls and clears myDeviceDetected, so a timeout needs a new
        ' connect.
        CloseCommunications()

        ' Stop the timer. The next call to read a report will start with the timer reset.

        tmrReadTimeout.Stop()

    End Sub
    ''' <summary>
    ''' Every button goes through enableButton, so the button states can be set from any thread.
    ''' </summary>
    Private Sub EnableControl(ByVal Enable As Boolean)
        enableButton(btnResetFX3, Enable)
        enableButton(btnSaveEDID, Enable)
        enableButton(btnSend, Enable)
        enableButton(btnReceive, Enable)
        enableButton(btnSendSerial, Enable)
        enableButton(btnETX, Enable)
        enableButton(btnSTX, Enable)
        enableButton(btnGetFX3Register, Enable)
        enableButton(btnSetFX3Register, Enable)
        enableButton(btnSPIFlashProgram, Enable)
        enableButton(btnSPIFlashVerify, Enable)
        enableButton(btnSPIFlashDump, Enable)
        enableButton(btnSPIErase, Enable)

        enableButton(btnGetFPGA, Enable)
        enableButton(btnSetFPGA, Enable)
        enableButton(btnSPIFPGAEDIDErase, Enable)
        enableButton(btnSPIFPGADump, Enable)
        enableButton(btnSPIFPGAVerify, Enable)
        enableButton(btnSPIFPGAProgram, Enable)

        enableButton(bntSaveEEPROMToBin, Enable)
        enableButton(bntProgramEEPROMFromBin, Enable)

        enableButton(btnHDMIRxGetRegister, Enable)
        enableButton(btnHDMIRxSetRegister, Enable)
        enableButton(btnHDMIRxGetRegister2, Enable)
        enableButton(btnHDMIRxSetRegister2, Enable)
        enableButton(btnProgramEDID, Enable)
        enableButton(btnVerifyEDID, Enable)
        enableButton(btnDumpEDID, Enable)
        enableButton(btnEraseEDID, Enable)

        enableButton(btnProgramSHA, Enable)
        enableButton(btnVerifySHA, Enable)


        enableButton(Button1, Enable)
        enableButton(btnProgramBlank, Enable)
        enableButton(btnBuildIMG, Enable)

        enableButton(btnGetFlashValue, Enable)
        enableButton(btnSetFlashValue, Enable)
        enableButton(btnGetSdiValue, Enable)
        enableButton(btnSetSdiValue, Enable)

        enableButton(btnSingle1, Enable)
        enableButton(btnSingle2, Enable)
        enableButton(btnSideBySide, Enable)
        enableButton(btnBigAndSmall, Enable)

        enableButton(btnPipTL, Enable)
        enableButton(btnPipTR, Enable)
        enableButton(btnPipBL, Enable)
        enableButton(btnPipBR, Enable)
        enableButton(btnSwap, Enable)
        enableButton(btnPipCustom, Enable)
        enableButton(btnSaveConfig, Enable)
        enableButton(btnEraseConfig, Enable)
        enableButton(btnSetTime, Enable)
        enableButton(btnSetFactory, Enable)
        enableButton(btnProgramApp, Enable)
        enableButton(btnFlashModule, Enable)

        enableButton(btnSetDescriptor, Enable)
        enableButton(btnGetDescriptor, Enable)
        enableButton(btnInput1, Enable)
        enableButton(btnInput2, Enable)


        enableButton(btnInput3, Enable)
        enableButton(btnInput4, Enable)
        enableButton(btnTestLan, Enable)

        enableButton(btnPutInBootloader, Enable)


        ' Timer2 and Timer4 follow the control state. Disabling the controls also stops both
        ' timers.
        Timer2.Enabled = Enable
        Timer4.Enabled = Enable
    End Sub
#End Region

#Region " Device Connection"
    '-----------------Connection to device---------------------------------------------
    ''''''''''''''''''''''''
    ''' Cross thread calls
    ''''''''''''''''''''''''
    Friend Sub OnDeviceChange(ByVal m As Message)
        Try
            'The OnDeviceChanged procedure handles WM_DEVICECHANGE messages for all devices2.

            If (m.WParam.ToInt32() = DBT_DEVICEARRIVAL) Then
                ' Every arrival is handled, not only the tracked device. The presence check, video
                ' device list and menus are refreshed for any device.
                DebugWriteLine("A device has been attached.")
                ' To find out if it's the expected device, compare its device path with the path 
                ' saved in myDevicePathName.

                If MyDeviceManagement.DeviceNameMatch(m, myDevicePathName) Then
                    ' myDevicePathName is only set after a successful FindTheHid, so before that
                    ' no arrival matches.
                    AddStringToLog1("My device attached.", Color.Black)
                End If
                IsGenie1080PPresent()
                GENIE1080P.DSVideoGraph.ListVideoCaptureDevice()
                updatemenu()
                updatemenu2()

            ElseIf (m.WParam.ToInt32() = DBT_DEVICEREMOVECOMPLETE) Then
                DebugWriteLine("A device has been removed.")

                If MyDeviceManagement.DeviceNameMatch(m, myDevicePathName) Then
                    AddStringToLog1("My device removed.", Color.Black)
                    ' The flag cleared here is on FrmMy, not the one FindTheHid sets through its
                    ' unqualified name.
                    FrmMy.myDeviceDetected = False
                End If

                If IsGenie1080PPresent() = False Then
                    'if module is detected we don't stop the video
                End If

                ' The video device list and menus are refreshed on every removal, whether or not
                ' the tracked device left.
                GENIE1080P.DSVideoGraph.ListVideoCaptureDevice()
                updatemenu()
                updatemenu2()

            ElseIf (m.WParam.ToInt32() = DBT_DEVNODES_CHANGED) Then
                'We don't know if any devices have been attached or removed.
                ' Use the DEV_BROADCAST_DEVICEINTERFACE information (Detail.DevNodes member) 
                ' to find out if devices have been attached or removed.

            End If
        Catch ex As Exception
            DisplayException(Me.Name, ex)
            ' The exception is shown and then rethrown to the message handler that called this
            ' method.
            Throw
        End Try
    End Sub
    'attempts to read back the name of the device to see if its still there
    Private Function isDevicePresent() As Boolean
        ' The array has 128 slots (0 to 127). The loop visits every slot until MemberIndex reaches
        ' 128, not only the slots that FindDeviceFromGuid filled.
        Dim DevicePathName(127) As String
        Dim hidGuid As System.Guid
        Dim Result As Boolean
        Dim MemberIndex As Int32
        Dim myHandle As Microsoft.Win32.SafeHandles.SafeFileHandle = Nothing

        Try
            ' ***
            ' API function: HidD_GetHidGuid

            '  Get the GUID for all system HIDs.

            ' Returns: the GUID in hidGuid.
            ' ***
            Call Hid.HidD_GetHidGuid(hidGuid)
            DebugWriteLine(MyDebugging.ResultOfAPICall("GetHidGuid"))
            DebugWriteLine("  GUID for system HIDs: " & hidGuid.ToString)

            ' Fill an array with the device path names of devices that match the requested GUID.

            Result = MyDeviceManagement.FindDeviceFromGuid(hidGuid, DevicePathName)

            If (Result = True) Then
                'Connect to GENIE Module ONLY
                MemberIndex = 0
                Do
                    ' ***
                    ' API function: CreateFile
                    '  Attempts to get a handle to a device.
                    '  Only the attributes are requested (no read or write access).
                    '   
                    ' Returns:
                    '  a handle to the device.
                    ' ***
                    myHandle = FileIO.CreateFile(DevicePathName(MemberIndex), _
                        0, _
                        FileIO.FILE_SHARE_READ Or FileIO.FILE_SHARE_WRITE, _
                        IntPtr.Zero, _
                        FileIO.OPEN_EXISTING, _
                        0, _
                        0)

                    If (Not (myHandle.IsInvalid)) Then

                        MyHid.DeviceAttributes.Size = Marshal.SizeOf(MyHid.DeviceAttributes)

                        ' ***
                        ' API function: HidD_GetAttributes

                        ' Requests information from the device.

                        ' Requires: the handle returned by CreateFile.
                        '           a pointer to a HIDD_ATTRIBUTES structure.

                        ' Returns:  the size of the HIDD_ATTRIBUTES structure.
                        '           Set .Size to the number of bytes in the structure.

                        '           the structures members. 
                        ' ***
                        Result = Hid.HidD_GetAttributes(myHandle, MyHid.DeviceAttributes)

                        If (Result = True) Then
                            ' Any PELDENOR product ID up to 256 and any Dratavia product ID up to
                            ' &HFFFF count as present. Keep this test in step with FindTheHid.
                            If (MyHid.DeviceAttributes.VendorID = VendorIDCypress And MyHid.DeviceAttributes.ProductID = ProductIDCypress) OrElse (MyHid.DeviceAttributes.VendorID = VendorIDNIGENI And MyHid.DeviceAttributes.ProductID = ProductIDGalvirix) OrElse (MyHid.DeviceAttributes.VendorID = VendorIDNIGENI And MyHid.DeviceAttributes.ProductID = ProductIDDalmevel) OrElse (MyHid.DeviceAttributes.VendorID = VendorIDNIGENI And MyHid.DeviceAttributes.ProductID = ProductIDGalvirix4K) OrElse (MyHid.DeviceAttributes.VendorID = VendorIDNIGENI And MyHid.DeviceAttributes.ProductID <= 256) OrElse (MyHid.DeviceAttributes.VendorID = VendorIDDratavia And MyHid.DeviceAttributes.ProductID <= &HFFFF) Then

                                ' The Finally block still runs on this Return and closes myHandle,
                                ' so no handle stays open after a successful check.
                                Return True

                            End If
                            myHandle.Close()
                        Else
                            myHandle.Close()
                        End If
                    End If
                    MemberIndex = MemberIndex + 1
                Loop Until ((MemberIndex = DevicePathName.Length))
            End If
            Return False
        Catch ex As Exception
            Throw
        Finally
            ' This closes the last handle opened, including on the True return. Closing a
            ' SafeFileHandle that is already closed has no further effect, so the earlier Close
            ' calls in the loop do no harm.
            If (myHandle IsNot Nothing) Then
                myHandle.Close()
            End If
        End Try
    End Function
    Private Function FindTheHid(Optional ByVal logOndiscoveryOnly As Boolean = False) As Boolean
        ' The array has 128 slots. The loop stops at the first accepted interface or after slot
        ' 127.
        Dim DevicePathName(127) As String
        Dim hidGuid As System.Guid
        Dim Result As Boolean
        Dim MemberIndex As Int32
        Dim ProductString As String
        Dim cbReportData() As Byte = Nothing
        Dim cbReport() As Byte = Nothing

        Try
            ' Close any previously opened device and its associated handle and stream.
            EnableControl(False)
            myDeviceDetected = False

            ' ***
            ' API function: HidD_GetHidGuid
            '  Get the GUID for all system HIDs.

            '  Returns: hidGuid() as the GUID.
            ' ***
            Call Hid.HidD_GetHidGuid(hidGuid)
            DebugWriteLine(MyDebugging.ResultOfAPICall("GetHidGuid"))
            DebugWriteLine("  GUID for system HIDs: " & hidGuid.ToString)

            ' Fill an array with the device path names of devices that match the requested GUID.
            Result = MyDeviceManagement.FindDeviceFromGuid(hidGuid, DevicePathName)
            If (Result = True) Then

                ' A Do loop converts each array element's name to a handle until the device is found.
                MemberIndex = 0
                Do
                    ' ***
                    '  API function: CreateFile

                    '  Attempts to get a handle to a device.

                    ' Returns: a handle to the device.
                    ' *** 
                    hidHandle = FileIO.CreateFile(DevicePathName(MemberIndex), _
                        0, _
                        FileIO.FILE_SHARE_READ Or FileIO.FILE_SHARE_WRITE, _
                        IntPtr.Zero, _
                        FileIO.OPEN_EXISTING, _
                        0, _
                        0)
                    DebugWriteLine(MyDebugging.ResultOfAPICall("CreateFile"))
                    DebugWriteLine("  Returned handle: " & hidHandle.ToString)

                    If (Not (hidHandle.IsInvalid)) Then
                        ' HidD_GetAttributes requires Size to hold the structure's byte count
                        ' before the call.
                        MyHid.DeviceAttributes.Size = Marshal.SizeOf(MyHid.DeviceAttributes)

                        Result = Hid.HidD_GetAttributes(hidHandle, MyHid.DeviceAttributes)

                        If Result Then
                            ' This condition must stay identical to the one in isDevicePresent, or
                            ' the presence check and the connect search will disagree. Any
                            ' PELDENOR product ID up to 256 and any Dratavia product ID up to
                            ' &HFFFF pass, not just the named IDs.
                            If (MyHid.DeviceAttributes.VendorID = VendorIDCypress And MyHid.DeviceAttributes.ProductID = ProductIDCypress) OrElse (MyHid.DeviceAttributes.VendorID = VendorIDNIGENI And MyHid.DeviceAttributes.ProductID = ProductIDGalvirix) OrElse (MyHid.DeviceAttributes.VendorID = VendorIDNIGENI And MyHid.DeviceAttributes.ProductID = ProductIDDalmevel) OrElse (MyHid.DeviceAttributes.VendorID = VendorIDNIGENI And MyHid.DeviceAttributes.ProductID = ProductIDGalvirix4K) OrElse (MyHid.DeviceAttributes.VendorID = VendorIDNIGENI And MyHid.DeviceAttributes.ProductID <= 256) OrElse (MyHid.DeviceAttributes.VendorID = VendorIDDratavia And MyHid.DeviceAttributes.ProductID <= &HFFFF) Then
                                ' Both the Vendor ID and Product ID match.
                                DebugWriteLine("  My device detected")

                                ' The tests run in order. The VendorID &H95D test is reached only
                                ' when ProductID is none of 1 to 16 or 19 to 23, so such a device
                                ' with one of those IDs gets the listed name instead. ID 17, or
                                ' any ID above 23 from another vendor, gives "UNKNOWN".
                                If MyHid.DeviceAttributes.ProductID = 1 Then
                                    ProductString = "GALVIRIX DVIUSB"
                                ElseIf MyHid.DeviceAttributes.ProductID = 2 Then
                                    ProductString = "DALMEVEL DVIUSB"
                                ElseIf MyHid.DeviceAttributes.ProductID = 3 Then
                                    ProductString = "DALMEVEL DUAL DVIUSB"
                                ElseIf MyHid.DeviceAttributes.ProductID = 4 Then ' 0x4
                                    ProductString = "GALVIRIX 4K2USB3"
                                ElseIf MyHid.DeviceAttributes.ProductID = 5 Then ' 0x5
                                    ProductString = "DALMEVEL 4K2USB3"
                                ElseIf MyHid.DeviceAttributes.ProductID = 6 Then
                                    ProductString = "GALVIRIX QUIK-HD"
                                ElseIf MyHid.DeviceAttributes.ProductID = 7 Then
                                    ProductString = "DALMEVEL HD2USB2"
                                ElseIf MyHid.DeviceAttributes.ProductID = 8 Then
                                    ProductString = "MIRORIA 4K2USB3"
                                ElseIf MyHid.DeviceAttributes.ProductID = 9 Then
                                    ProductString = "GALVIRIX VGA2USB3"
                                ElseIf MyHid.DeviceAttributes.ProductID = 10 Then
                                    ProductString = "DALMEVEL VGA2USB3"
                                ElseIf MyHid.DeviceAttributes.ProductID = 11 Then
                                    ProductString = "GALVIRIX SDI2USB3"
                                ElseIf MyHid.DeviceAttributes.ProductID = 12 Then
                                    ProductString = "MIRORIA CHROMATIC"
                                ElseIf MyHid.DeviceAttributes.ProductID = 13 Then
                                    ProductString = "SYRILIA SHARE DUAL VIDEO"
                                ElseIf MyHid.DeviceAttributes.ProductID = 14 Then
                                    ProductString = "SYRILIA SHARE SINGLE VIDEO"
                                ElseIf MyHid.DeviceAttributes.ProductID = 15 Then
                                    ProductString = "SYRILIA SHARE2"
                                ElseIf MyHid.DeviceAttributes.ProductID = 19 Then
                                    ProductString = "SYRILIA SHARE2U"
                                ElseIf MyHid.DeviceAttributes.ProductID = 21 Then
                                    ProductString = "SYRILIA CAM300"
                                ElseIf MyHid.DeviceAttributes.ProductID = 22 Then
                                    ProductString = "SYRILIA CAM200"
                                ElseIf MyHid.DeviceAttributes.ProductID = 23 Then
                                    ProductString = "SYRILIA QUIK-SDI"
                                ElseIf MyHid.DeviceAttributes.ProductID = 20 Then
                                    ProductString = "SYRILIA SHARE1 REV2"
                                ElseIf MyHid.DeviceAttributes.ProductID = 16 Then
                                    ProductString = "SYRILIA HD2USB3"
                                ElseIf MyHid.DeviceAttributes.VendorID = &H95D Then
                                    ProductString = "DRATAVIA RIGEL"
                                ElseIf MyHid.DeviceAttributes.ProductID = 18 Then
                                    ProductString = "RNI BROADCASTER"
                                Else
                                    ProductString = "UNKNOWN"
                                End If

                                ' Products 9 and 10 set only the second-receiver (_2) addresses.
                                ' The primary addresses are not written here, so they keep
                                ' whatever values an earlier detection or the defaults left in
                                ' HIDCommand.
                                If MyHid.DeviceAttributes.ProductID = 9 Or MyHid.DeviceAttributes.ProductID = 10 Then
                                    HIDCommand.ADV_I2C_ADDRESS_IO_2 = &H40
                                    HIDCommand.ADV_I2C_ADDRESS_CEC_2 = &H80
                                    HIDCommand.ADV_I2C_ADDRESS_INFO_2 = &H7C
                                    HIDCommand.ADV_I2C_ADDRESS_DPLL_2 = &H4C
                                    HIDCommand.ADV_I2C_ADDRESS_KSV_2 = &H64
                                    HIDCommand.ADV_I2C_ADDRESS_EDID_2 = &H6C
                                    HIDCommand.ADV_I2C_ADDRESS_HDMI_2 = &H68
                                    HIDCommand.ADV_I2C_ADDRESS_CP_2 = &H44
                                ElseIf MyHid.DeviceAttributes.ProductID = 13 Or MyHid.DeviceAttributes.ProductID = 14 Or MyHid.DeviceAttributes.ProductID = 15 Or MyHid.DeviceAttributes.ProductID = 20 Or MyHid.DeviceAttributes.ProductID = 18 Or MyHid.DeviceAttributes.ProductID = 22 Then
                                    'primary ADV7611 component
                                    HIDCommand.ADV_I2C_ADDRESS_IO = &H98
                                    HIDCommand.ADV_I2C_ADDRESS_CEC = &H82
                                    HIDCommand.ADV_I2C_ADDRESS_INFO = &H7D
                                    HIDCommand.ADV_I2C_ADDRESS_DPLL = &H4E
                                    HIDCommand.ADV_I2C_ADDRESS_KSV = &H66
                                    HIDCommand.ADV_I2C_ADDRESS_EDID = &H5C
                                    HIDCommand.ADV_I2C_ADDRESS_HDMI = &H7A
                                    HIDCommand.ADV_I2C_ADDRESS_CP = &H46
                                    'second ADV7611 component
                                    HIDCommand.ADV_I2C_ADDRESS_IO_2 = &H40
                                    HIDCommand.ADV_I2C_ADDRESS_CEC_2 = &H80
                                    HIDCommand.ADV_I2C_ADDRESS_INFO_2 = &H7C
                                    HIDCommand.ADV_I2C_ADDRESS_DPLL_2 = &H4C
                                    HIDCommand.ADV_I2C_ADDRESS_KSV_2 = &H64
                                    HIDCommand.ADV_I2C_ADDRESS_EDID_2 = &H6C
                                    HIDCommand.ADV_I2C_ADDRESS_HDMI_2 = &H68
                                    HIDCommand.ADV_I2C_ADDRESS_CP_2 = &H44
                                Else
                                    'primary ADV7611 component
                                    HIDCommand.ADV_I2C_ADDRESS_IO = &H98
                                    HIDCommand.ADV_I2C_ADDRESS_CEC = &H80
                                    HIDCommand.ADV_I2C_ADDRESS_INFO = &H7C
                                    HIDCommand.ADV_I2C_ADDRESS_DPLL = &H4C
                                    HIDCommand.ADV_I2C_ADDRESS_KSV = &H64
                                    HIDCommand.ADV_I2C_ADDRESS_EDID = &H6C
                                    HIDCommand.ADV_I2C_ADDRESS_HDMI = &H68
                                    HIDCommand.ADV_I2C_ADDRESS_CP = &H44
                                End If

                                ' VendorID prints as four hex digits and ProductID as at least
                                ' two. For example, vendor &HABC with product &H1A shows "0ABC-1A
                                ' UNKNOWN", and product &H100 shows "100".
                                lblVendorPRoductID.Text = String.Format("{0:X4}-{1:X2} {2}", _
                                             MyHid.DeviceAttributes.VendorID, _
                                             MyHid.DeviceAttributes.ProductID, ProductString)

                                ' Only interfaces whose path contains "mi_02" or "mi_04" are
                                ' accepted. Contains is a case-sensitive ordinal match, so the
                                ' path must carry the lowercase form. A matching device on any
                                ' other interface updates the label and has its handle closed,
                                ' but does not stop the loop.
                                If (DevicePathName(MemberIndex).Contains("mi_02") Or DevicePathName(MemberIndex).Contains("mi_04")) Then

                                    myDeviceDetected = True
                                    myDevicePathName = DevicePathName(MemberIndex)
                                    EnableControl(True)

                                    ' EnableControl(True) has already enabled Timer2; this keeps
                                    ' it on for the accepted interface.
                                    Timer2.Enabled = True

                                Else
                                    hidHandle.Close()
                                End If
                            Else
                                myDeviceDetected = False
                                ' The handle of a device that fails the vendor/product test is
                                ' closed before the next slot is tried.
                                hidHandle.Close()
                                Timer2.Enabled = False
                            End If
                        Else
                            ' There was a problem in retrieving the information.
                            DebugWriteLine("  Error in filling HIDD_ATTRIBUTES structure.")
                            myDeviceDetected = False
                            ' The handle is closed when the attributes cannot be read, and the
                            ' search moves on.
                            hidHandle.Close()
                        End If
                    End If

                    ' Keep looking until we find our device or get to the end of the array.
                    MemberIndex = MemberIndex + 1

                Loop Until (myDeviceDetected = True Or MemberIndex = DevicePathName.Length)

            End If

            If (myDeviceDetected = True) Then
                ' The device was detected.
                ' Register to receive notifications if the device is removed or attached....
                ' Requires a handle to the device.

                Try
                    ' Unregister first so that reconnecting never leaves two notification
                    ' registrations for the same window.
                    MyDeviceManagement.StopReceivingDeviceNotifications(deviceNotificationHandle)
                Catch ex As Exception
                    ' Ignore errors from trying to unregister when not currently registered.
                End Try
                ' The notification is tied to myDevicePathName, the accepted mi_02 or mi_04
                ' interface, not to the first matching device.
                Result = MyDeviceManagement.RegisterForDeviceNotifications(myDevicePathName, FrmMy.Handle, hidGuid, deviceNotificationHandle)
                DebugWriteLine("RegisterForDeviceNotifications = " & Result)

                ' The  Capabilities method retrieves the device's Capabilities.
                MyHid.Capabilities = MyHid.GetDeviceCapabilities(hidHandle)

                ' If registration failed, the capabilities are read but the device is not reopened
                ' for read and write.
                If Result Then

                    AddStringToLog1("MyHid.Capabilities.OutputReportByteLength = " & MyHid.Capabilities.OutputReportByteLength, Color.Black)
                    ' Get the Usage.
                    hidUsage = MyHid.GetHidUsage(MyHid.Capabilities)

                    ' This must run while hidHandle is still the attribute-only handle, before it
                    ' is closed and reopened for read and write below.
                    GetInputReportBufferSize()

                    ' When done working with the device, close the handle to make it available to other applications.
                    hidHandle.Close()

                    ' API function: CreateFile

                    ' Uses: path from GetDevicePath and the handle variable.
                    hidHandle = FileIO.CreateFile(myDevicePathName, FileIO.GENERIC_READ Or FileIO.GENERIC_WRITE, FileIO.FILE_SHARE_READ Or FileIO.FILE_SHARE_WRITE, IntPtr.Zero, FileIO.OPEN_EXISTING, 0, 0)

                    ' A failed read/write open is taken to mean the system holds exclusive access.
                    ' In that case no FileStream is created, so fileStreamdevicedata keeps its
                    ' earlier value.
                    If (hidHandle.IsInvalid) Then
                        ' The device is a system Mouse or keyboard.

                        ' Windows 2000 obtains and retains exclusive read access to Mouse and keyboard Input reports
                        ' and read and write access to Output and Feature reports.

                        exclusiveAccess = True
                        AddStringToLog1("The device is a system " & hidUsage & ".", Color.Black)
                        AddStringToLog1("Windows 2000 and Windows XP obtain exclusive access to Input and Output reports for this devices.", Color.Black)
                        AddStringToLog1("Applications can access Feature reports only.", Color.Black)
                    Else
                        ' The device is not a system Mouse or keyboard.

                        ' Set the Input report buffer size to the number of bytes in an Input report.
                        ' Actual Input reports may be shorter.

                        ' Set size to the maximum number of bytes in an Input report:
                        If MyHid.Capabilities.InputReportByteLength > 0 Then
                            ' The buffer is sized to the largest Input report. The FileStream
                            ' buffer uses the same length and is synchronous (isAsync False).
                            Array.Resize(cbReportData, MyHid.Capabilities.InputReportByteLength)
                            fileStreamdevicedata = New FileStream(hidHandle, System.IO.FileAccess.ReadWrite, cbReportData.Length, False)
                        End If

                        ' Set the size of the Output report buffer to the number of bytes in an Output report.
                        ' Actual Output reports may be shorter.

                        ' Set size to the maximum number of bytes in an Output report:

                        If MyHid.Capabilities.OutputReportByteLength > 0 Then
                            ' The Output buffer is sized only when the device reports a non-zero
                            ' length; otherwise cbReport stays Nothing.
                            Array.Resize(cbReport, MyHid.Capabilities.OutputReportByteLength)
                        End If


                        ' Flush any waiting reports in the input buffer. (may need to reduce the timeout if no reports are pending)
                        MyHid.FlushQueue(hidHandle)

                        Timer2.Enabled = True

                    End If
                End If
            Else
                ' The device wasn't detected.
                If (logOndiscoveryOnly = False) Then AddStringToLog1("Device not found.", Color.Black)
                DebugWriteLine(" Device not found.")
            End If
            If myDeviceDetected = False Then
                ' The label is reset only when no interface was accepted. Otherwise it keeps the
                ' last matching device's text.
                lblVendorPRoductID.Text = "Not Connected!"
            End If

            Return myDeviceDetected

        Catch ex As Exception
            DisplayException(Me.Name, ex)
            Throw
        End Try

    End Function

#End Region

#Region "USB Terminal"
    Private Sub Connect()

        Try
            ' If a device is already detected, this returns without rescanning, so the connect
            ' button does not pick up a different module.
            If myDeviceDetected Then Exit Sub

            FindTheHid()

            Exit Sub
        Catch ex As Exception
            DisplayException(Me.Name, ex)
            Throw
        Finally
            If myDeviceDetected = False Then

            End If
        End Try

    End Sub
    Private Sub cmdFindDevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnect.Click
        Connect()

        ' Timer4 is enabled even when no device was found, although EnableControl(False) turned it
        ' off during the search.
        Timer4.Enabled = True
    End Sub
#End Region

    ''' 
    ''' <summary>

    ''' Close the communications with the device and set the device to nothing.

    ''' </summary>

    Private Sub CloseCommunications()

        ' The next lines prevent errors in Windows 98 when the application 
        ' closes before This disposes the object for the stream.

        If (Not (fileStreamdevicedata Is Nothing)) Then

            ' The stream wraps hidHandle, so it is closed before the handle is checked and closed.
            fileStreamdevicedata.Close()

        End If

        If (Not (hidHandle Is Nothing)) Then
            If (Not (hidHandle.IsInvalid)) Then

                hidHandle.Close()

            End If
        End If

        ' This also stops Timer2 and Timer4 along with the controls.
        EnableControl(False)


        myDeviceDetected = False

    End Sub


End Class
