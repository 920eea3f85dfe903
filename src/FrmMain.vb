#Region " Imports "
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports System.Threading
Imports System.Windows.Forms
Imports System.Convert
Imports System.Environment
Imports Microsoft.Win32.SafeHandles
Imports System.IO
Imports Microsoft.VisualBasic
Imports USB3Debugger.GENIE1080P
Imports System.Net.Sockets
Imports System.Net.NetworkInformation
Imports System.Threading.ThreadPool
Imports System.Timers
Imports System.Math
Imports System.Array
Imports System.ValueType
Imports CyUSB 'Syrilia modification
#End Region

Partial Friend Class FrmMain
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    'Label for Tooltip
    Public ToolTip1 As System.Windows.Forms.ToolTip

#Region " Controls "
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to whatever control is currently assigned to each
    ''' field. Replacing a field's object moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents txtSendBytes As System.Windows.Forms.TextBox
    Friend WithEvents btnDisconnect As System.Windows.Forms.Button
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtFX3RegisterValue As System.Windows.Forms.TextBox
    Friend WithEvents txtFX3Register As System.Windows.Forms.TextBox
    Friend WithEvents btnSetFX3Register As System.Windows.Forms.Button
    Friend WithEvents btnGetFX3Register As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSPIFlashVerify As System.Windows.Forms.Button
    Friend WithEvents btnSPIFlashProgram As System.Windows.Forms.Button
    Friend WithEvents btnSPIFlashDump As System.Windows.Forms.Button
    ''' <summary>
    ''' Setting Value below Minimum or above Maximum throws ArgumentOutOfRangeException, so a
    ''' progress figure has to be clamped first. With Maximum 100, 3 of 7 blocks done gives 3 * 100
    ''' \ 7 = 42. The same holds for every progress bar on the form.
    ''' </summary>
    Friend WithEvents pgsSPIFlashUpdate As System.Windows.Forms.ProgressBar
    Friend WithEvents btnSPIErase As System.Windows.Forms.Button
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtFPGAValue As System.Windows.Forms.TextBox
    Friend WithEvents txtFPGARegister As System.Windows.Forms.TextBox
    Friend WithEvents btnSetFPGA As System.Windows.Forms.Button
    Friend WithEvents btnGetFPGA As System.Windows.Forms.Button
    Friend WithEvents lblFX3EEPROMProg As System.Windows.Forms.Label
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents lblFPGAUpdateProg As System.Windows.Forms.Label
    Friend WithEvents btnSPIFPGAEDIDErase As System.Windows.Forms.Button
    Friend WithEvents pgsSPIFPGAUpdate As System.Windows.Forms.ProgressBar
    Friend WithEvents btnSPIFPGADump As System.Windows.Forms.Button
    Friend WithEvents btnSPIFPGAVerify As System.Windows.Forms.Button
    Friend WithEvents btnSPIFPGAProgram As System.Windows.Forms.Button
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handlers may touch controls
    ''' directly, and one Tick never overlaps another. Ticks queue behind other UI work, though, and
    ''' a slow handler freezes the whole form. The same holds for Timer2, Timer3 and Timer4.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents lblEDIDProgress As System.Windows.Forms.Label
    Friend WithEvents btnEraseEDID As System.Windows.Forms.Button
    Friend WithEvents pgsSPIEDIDUpdate As System.Windows.Forms.ProgressBar
    Friend WithEvents btnDumpEDID As System.Windows.Forms.Button
    Friend WithEvents btnVerifyEDID As System.Windows.Forms.Button
    Friend WithEvents btnProgramEDID As System.Windows.Forms.Button
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' SelectedIndex is -1 and SelectedItem is Nothing while no entry is chosen, and that case must
    ''' be handled before reading a choice. The same holds for cbxHDMIRxMap2 and for the device,
    ''' caps, frame-rate and audio lists.
    ''' </summary>
    Friend WithEvents cbxHDMIRxMap As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtHDMIRxValue As System.Windows.Forms.TextBox
    Friend WithEvents txtHDMIRxRegister As System.Windows.Forms.TextBox
    Friend WithEvents btnHDMIRxSetRegister As System.Windows.Forms.Button
    Friend WithEvents Label94 As System.Windows.Forms.Label
    Friend WithEvents Label95 As System.Windows.Forms.Label
    Friend WithEvents Label96 As System.Windows.Forms.Label
    Friend WithEvents Label97 As System.Windows.Forms.Label
    Friend WithEvents Label98 As System.Windows.Forms.Label
    Friend WithEvents Label99 As System.Windows.Forms.Label
    Friend WithEvents Label100 As System.Windows.Forms.Label
    Friend WithEvents Label101 As System.Windows.Forms.Label
    Friend WithEvents Label102 As System.Windows.Forms.Label
    Friend WithEvents Label103 As System.Windows.Forms.Label
    Friend WithEvents Label104 As System.Windows.Forms.Label
    Friend WithEvents Label105 As System.Windows.Forms.Label
    Friend WithEvents Label106 As System.Windows.Forms.Label
    Friend WithEvents btnInput4 As System.Windows.Forms.Button
    Friend WithEvents btnInput3 As System.Windows.Forms.Button
    Friend WithEvents btnInput2 As System.Windows.Forms.Button
    Friend WithEvents btnInput1 As System.Windows.Forms.Button
    Friend WithEvents btnTestLan As System.Windows.Forms.Button
    Friend WithEvents cbxResetLoop As System.Windows.Forms.CheckBox
#End Region

#Region " Video and Audio "

    ''' <summary>
    ''' Until first assigned this holds DateTime.MinValue. An interval measured from it spans
    ''' centuries, and a frame rate computed against it comes out near zero, so it must be set when
    ''' a stream starts. The same holds for currentTime2.
    ''' </summary>
    Private currentTime As DateTime
    Private currentTime2 As DateTime
    ''' <summary>
    ''' These frame counts are Integers. At 60 frames per second a count stays in range for
    ''' 2,147,483,647 / 60, about 35.8 million seconds, or roughly 414 days of streaming.
    ''' </summary>
    Private currentFrames As Integer
    Private currentFrames2 As Integer
#End Region

#Region " Constants and Structures "

    ' MAXIMUM_NUMBER_OF_LINE = the maximum number of lines in the received data display
    ' window before it is reset.

    Const MAXIMUM_NUMBER_OF_LINE As UInt64 = 50000

    ' The DISPLAY_DEBUG_ON_TEXT_BOX constant can be set to True to support on-screen debug.

    Const DISPLAY_DEBUG_ON_TEXT_BOX As Boolean = False

#End Region

#Region " Windows syriliaBulk Control Constants and Structures "
    'Syrilia device Identifier
    Public Const SYRILIA_OLD_PNPID As String = "USB\VID_04B4&PID_00FA"
    ''' <summary>
    ''' These are Windows hardware-ID strings, with VID and PID as four hex digits each. A full
    ''' device instance ID continues after this prefix with a backslash and an instance part, so it
    ''' has to be matched by prefix, not by equality. These entries share the vendor part and differ
    ''' only in PID.
    ''' </summary>
    Public Const SYRILIA_GALVIRIX_PNPID As String = "USB\VID_2997&PID_0001"
    Public Const SYRILIA_DALMEVEL_PNPID As String = "USB\VID_2997&PID_0002"
    Public Const SYRILIA_GALVIRIX_2_PNPID As String = "USB\VID_2997&PID_0003"
    Public Const SYRILIA_GALVIRIX_4K As String = "USB\VID_2997&PID_0004"
    Public Const SYRILIA_DALMEVEL_4K_PNPID As String = "USB\VID_2997&PID_0005"

    ''' <summary>
    ''' SendARP expects DestIP as the IPv4 address packed into an Integer in network byte order. For
    ''' a.b.c.d on little-endian Windows that is a + b*256 + c*65536 + d*16777216, read as a signed
    ''' value. BitConverter.ToInt32 over IPAddress.GetAddressBytes produces exactly that.
    ''' </summary>
    Public Const SERVER_IP As String = "192.168.0.2"
    ''' <summary>
    ''' SendARP returns 0 on success and writes the hardware address into pMacAddr. PhyAddrLen goes
    ''' in as the buffer size, 6 for Ethernet, and comes back as the number of bytes written. To
    ''' compare a result with this dash-separated form, format each byte as two uppercase hex digits
    ''' and join them with dashes.
    ''' </summary>
    Public Const SERVER_MAC As String = "00-1E-C9-28-FA-35"

    Public Const SOFT_PW As String = "3383"


    'Syrilia - for debugging
    Private usbDevices As CyUSB.USBDeviceList
    Private myDevice As CyUSB.CyUSBDevice

    'Access to the device.'

    ' Use a a filestream for API access to a device.'

    Private deviceNotificationHandle As IntPtr

    '  When you request access to a HID without requesting exclusive
    '  access, Windows sets the sharing mode to FILE_SHARE_READ |
    '  FILE_SHARE_WRITE. Access via the device interface is limited to
    '  WriteFile and ReadFile.

    Private exclusiveAccess As Boolean
    ''' <summary>
    ''' When this stream is created over a SafeFileHandle such as hidHandle, it takes ownership of
    ''' that handle. Disposing the stream closes the handle, so the handle must not be read, written
    ''' or closed on its own afterwards.
    ''' </summary>
    Private fileStreamdevicedata As IO.FileStream

    ''' <summary>
    ''' A failed CreateFile call returns a SafeFileHandle whose IsInvalid is True rather than
    ''' Nothing, so both conditions need checking before use. Disposing it closes the native handle
    ''' once, and a later Dispose does nothing.
    ''' </summary>
    Private hidHandle As SafeFileHandle
    Private hidUsage As String
    Private myDeviceDetected As Boolean
    Private myDevicePathName As String

    ''' <summary>
    ''' This is a separate handle from hidHandle with its own lifetime. Closing one leaves the other
    ''' open, so both need disposing when the device goes away.
    ''' </summary>
    Private writeHandle As SafeFileHandle

#End Region

#Region " Form and Control Variables "

    ' Declare a management object of the Debugging class.  The Debugging
    ' class provides an on-screen debug destination. A production application might log
    ' to a disk file.

    ' Declare a management object of the DeviceManagement class.  The
    ' DeviceManagement object contains all of the code that interacts with WinClasses
    ' and performs device communications.

    ' Declare and class object of the Hid class.  The class contains
    ' HID-specific comminications code.
    ''' <summary>
    ''' Unlike the form timers, System.Timers.Timer raises Elapsed on a thread pool thread unless
    ''' SynchronizingObject is set. Any control update from its handler therefore needs Invoke or
    ''' BeginInvoke. With AutoReset left at its default of True, Elapsed keeps firing, and a handler
    ''' slower than Interval can run on two threads at once. Being Shared, one instance serves every
    ''' FrmMain.
    ''' </summary>
    Private Shared tmrReadTimeout As System.Timers.Timer
    ''' <summary>
    ''' The same threading rules as tmrReadTimeout apply. An Elapsed already queued can still run
    ''' just after Stop, so its handler must cope with device handles that are already closed.
    ''' </summary>
    Private Shared tmrContinuousDataCollect As System.Timers.Timer

    ' myFrmMain is a self-reference to the form.
    Friend FrmMy As FrmMain

#End Region

#Region "Syrilia addedd the variable for debuging"

#End Region

#Region " Other Constants "
    'Syrilia add for USB3 into test.
    ' vendor ID

    ' product ID
#End Region

#Region "Syrilia added the variable for USB3 in test"

    'Declare of VenderId, Product Id and associated device

#End Region

#Region " USB3 Interface UI "
    'USB3 Interface UI constant

#End Region

#Region "For Debug Display"
#End Region
#Region "Error Count"


#End Region

#Region "Syrilia Added for device is detected or not for test"

#End Region
#Region "Syrilia Added "
    'call the ARP
    Public Declare Function SendARP Lib "iphlpapi.dll" (ByVal DestIP As Integer, ByVal SrcIP As Integer, ByVal pMacAddr As Byte(), ByRef PhyAddrLen As Integer) As Integer


#End Region

End Class
