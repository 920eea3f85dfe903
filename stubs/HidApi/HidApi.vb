' Stand-in for the Windows HID API as the program uses it: hid.dll (HidD_*, HidP_GetCaps), setupapi device-interface
' enumeration, kernel32 CreateFile and RegisterDeviceNotification, wrapped in the classes Hid, DeviceManagement, FileIO
' and Debugging with the DBT_* constants (global namespace, called members only). The one HID device it knows is the
' simulated capture module (ModuleStandIn.CaptureModule): its interface 2 is listed while the module firmware runs.
' A handle from FileIO.CreateFile is a real OS file handle, so the program's own FileStream writes its output reports
' to it; the reports are handed to the module in order, and HidD_GetInputReport answers with the module's reply.

''' <summary>WM_DEVICECHANGE event types.</summary>
Public Module DeviceChangeEvents
    Public Const DBT_DEVNODES_CHANGED As Integer = &H7
    Public Const DBT_DEVICEARRIVAL As Integer = &H8000
    Public Const DBT_DEVICEREMOVECOMPLETE As Integer = &H8004
End Module

''' <summary>hid.dll.</summary>
Public Class Hid

    <StructLayout(LayoutKind.Sequential)>
    Public Structure HIDD_ATTRIBUTES
        Public Size As Int32
        Public VendorID As UInt16
        Public ProductID As UInt16
        Public VersionNumber As UInt16
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure HIDP_CAPS
        Public Usage As UInt16
        Public UsagePage As UInt16
        Public InputReportByteLength As UInt16
        Public OutputReportByteLength As UInt16
    End Structure

    ' The module's HID interface: vendor-defined usage page, 64-byte reports without report IDs (65 with the ID byte).
    Private Const ReportLength As UInt16 = 65
    Private Const VendorUsagePage As UInt16 = &HFF00US
    Private Const InputBuffers As Integer = 32

    Public DeviceAttributes As HIDD_ATTRIBUTES
    Public Capabilities As HIDP_CAPS
    Public EnableLog As Boolean = True

    Public Shared Sub HidD_GetHidGuid(ByRef HidGuid As Guid)
        HidGuid = HidTransport.HidClassGuid
        HidTransport.LastError = 0
    End Sub

    Public Shared Function HidD_GetAttributes(ByVal HidDeviceObject As SafeFileHandle, ByRef Attributes As HIDD_ATTRIBUTES) As Boolean
        If Not HidTransport.IsDeviceHandle(HidDeviceObject) Then Return False
        Attributes.VendorID = CaptureModule.VendorID
        Attributes.ProductID = CaptureModule.Instance.ProductID
        Attributes.VersionNumber = &H100
        Return True
    End Function

    Public Function GetDeviceCapabilities(ByVal hidHandle As SafeFileHandle) As HIDP_CAPS
        Dim caps As New HIDP_CAPS
        If HidTransport.IsDeviceHandle(hidHandle) Then
            caps.UsagePage = VendorUsagePage
            caps.Usage = 1
            caps.InputReportByteLength = ReportLength
            caps.OutputReportByteLength = ReportLength
        End If
        Return caps
    End Function

    Public Function GetHidUsage(ByVal MyCapabilities As HIDP_CAPS) As String
        If MyCapabilities.UsagePage = 1 Then
            If MyCapabilities.Usage = 2 Then Return "mouse"
            If MyCapabilities.Usage = 6 Then Return "keyboard"
        End If
        Return ""
    End Function

    Public Function GetNumberOfInputBuffers(ByVal hidDeviceObject As SafeFileHandle, ByRef numberOfInputBuffers As Int32) As Boolean
        If Not HidTransport.IsDeviceHandle(hidDeviceObject) Then Return False
        numberOfInputBuffers = InputBuffers
        Return True
    End Function

    ''' <summary>Hands every output report written so far to the module; there is no input report queue to empty.</summary>
    Public Function FlushQueue(ByVal hidHandle As SafeFileHandle) As Boolean
        Return HidTransport.IsDeviceHandle(hidHandle)
    End Function

    ''' <summary>HidD_GetInputReport (GET_REPORT on the control pipe): report ID 0, then the module's latest reply.</summary>
    Public Function GetInputReportViaControlTransfer(ByVal hidHandle As SafeFileHandle, ByRef inputReportBuffer As Byte()) As Boolean
        If inputReportBuffer Is Nothing OrElse inputReportBuffer.Length < 1 Then Return False
        Dim reply As Byte() = HidTransport.TakeReply(hidHandle)
        If reply Is Nothing Then Return False
        inputReportBuffer(0) = 0
        Array.Copy(reply, 0, inputReportBuffer, 1, Math.Min(reply.Length, inputReportBuffer.Length - 1))
        Return True
    End Function

    ''' <summary>The HID API stood in for here is that of Windows XP and later (HidD_GetInputReport exists).</summary>
    Public Function IsWindowsXpOrLater() As Boolean
        Return True
    End Function

End Class

''' <summary>setupapi device-interface enumeration and device notifications.</summary>
Public Class DeviceManagement

    Private Const DBT_DEVTYP_DEVICEINTERFACE As Integer = 5

    Private Shared ReadOnly Registrations As New Dictionary(Of IntPtr, String)
    Private Shared _lastNotification As Integer

    ''' <summary>Fills devicePathName with the paths of the present interfaces of class myGuid; False when there is none.</summary>
    Public Function FindDeviceFromGuid(ByVal myGuid As Guid, ByRef devicePathName() As String) As Boolean
        Dim path As String = HidTransport.DevicePath
        If myGuid <> HidTransport.HidClassGuid OrElse path Is Nothing Then
            HidTransport.LastError = 259 ' ERROR_NO_MORE_ITEMS
            Return False
        End If
        devicePathName = New String() {path}
        HidTransport.LastError = 0
        Return True
    End Function

    ''' <summary>True when the WM_DEVICECHANGE message m is about the device interface mydevicePathName.</summary>
    Public Function DeviceNameMatch(ByVal m As System.Windows.Forms.Message, ByVal mydevicePathName As String) As Boolean
        Try
            If mydevicePathName Is Nothing OrElse m.LParam = IntPtr.Zero Then Return False
            ' DEV_BROADCAST_DEVICEINTERFACE: size, device type, reserved, class GUID, then the name.
            Dim size As Integer = Marshal.ReadInt32(m.LParam, 0)
            If Marshal.ReadInt32(m.LParam, 4) <> DBT_DEVTYP_DEVICEINTERFACE OrElse size <= 28 Then Return False
            Dim name As String = Marshal.PtrToStringUni(IntPtr.Add(m.LParam, 28), (size - 28) \ 2)
            Return String.Compare(name.TrimEnd(ChrW(0)), mydevicePathName, StringComparison.OrdinalIgnoreCase) = 0
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function RegisterForDeviceNotifications(ByVal devicePathName As String, ByVal formHandle As IntPtr, ByVal classGuid As Guid, ByRef deviceNotificationHandle As IntPtr) As Boolean
        Try
            If formHandle = IntPtr.Zero Then Return False
            _lastNotification += 1
            deviceNotificationHandle = New IntPtr(_lastNotification)
            Registrations(deviceNotificationHandle) = devicePathName
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub StopReceivingDeviceNotifications(ByVal deviceNotificationHandle As IntPtr)
        Try
            Registrations.Remove(deviceNotificationHandle)
        Catch ex As Exception
        End Try
    End Sub

End Class

''' <summary>Win32 error text of the last stood-in API call.</summary>
Public Class Debugging

    Public Function ResultOfAPICall(ByVal functionName As String) As String
        Return functionName & ": " & New System.ComponentModel.Win32Exception(HidTransport.LastError).Message
    End Function

End Class

''' <summary>kernel32 CreateFile; shadows the namespace Microsoft.VisualBasic.FileIO for the program.</summary>
Public Class FileIO

    Public Const FILE_SHARE_READ As Int32 = 1
    Public Const FILE_SHARE_WRITE As Int32 = 2
    Public Const OPEN_EXISTING As Int32 = 3
    Public Const GENERIC_READ As Int32 = &H80000000
    Public Const GENERIC_WRITE As Int32 = &H40000000

    ''' <summary>Opens the module's HID interface; any other name gives an invalid handle.</summary>
    Public Shared Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As Int32, ByVal dwShareMode As Int32, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Int32, ByVal dwFlagsAndAttributes As Int32, ByVal hTemplateFile As IntPtr) As SafeFileHandle
        Return HidTransport.Open(lpFileName)
    End Function

End Class

''' <summary>
''' The module's HID interface as the OS shows it. Each open handle is a real file handle on an unlinked temporary file:
''' the program writes its 65-byte output reports there through its FileStream; they are read back through a second
''' handle and handed to the module, in order, before any other call looks at the device.
''' </summary>
Friend NotInheritable Class HidTransport

    Friend Shared ReadOnly HidClassGuid As New Guid("4d1e55b2-f16f-11cf-88cb-001111000030")
    Friend Shared LastError As Integer

    Private Const ReportLength As Integer = 65

    Private Class OpenDevice
        Public Handle As WeakReference
        Public Reports As FileStream
        Public Done As Long
    End Class

    Private Shared ReadOnly OpenDevices As New List(Of OpenDevice)
    Private Shared _lastReply(63) As Byte
    Private Shared _replyWaiting As Boolean

    Private Sub New()
    End Sub

    ''' <summary>The interface path while the module firmware runs (interface 2, "mi_02"), else Nothing.</summary>
    Friend Shared ReadOnly Property DevicePath As String
        Get
            DeliverReports()
            Dim fx3 As CaptureModule = CaptureModule.Instance
            If fx3.Mode <> BootMode.Firmware Then Return Nothing
            Return String.Format("\\?\hid#vid_{0:x4}&pid_{1:x4}&mi_02#7&2a6c51f3&0&0000#{{{2}}}", CaptureModule.VendorID, fx3.ProductID, HidClassGuid)
        End Get
    End Property

    ''' <summary>
    ''' The module's latest reply for a GET_REPORT on handle. A reply the module gave just before it reset (register 0xFF)
    ''' can still be taken once, even when the firmware did not come back.
    ''' </summary>
    Friend Shared Function TakeReply(handle As SafeFileHandle) As Byte()
        If IsDeviceHandle(handle) OrElse (_replyWaiting AndAlso LastError = 1167) Then
            _replyWaiting = False
            Return _lastReply
        End If
        Return Nothing
    End Function

    Friend Shared Function Open(fileName As String) As SafeFileHandle
        Dim current As String = DevicePath
        If fileName Is Nothing OrElse current Is Nothing OrElse String.Compare(fileName, current, StringComparison.OrdinalIgnoreCase) <> 0 Then
            LastError = 2 ' ERROR_FILE_NOT_FOUND
            Return New SafeFileHandle(New IntPtr(-1), True)
        End If
        Dim name As String = Path.Combine(Path.GetTempPath(), "hid-" & Guid.NewGuid().ToString("N") & ".reports")
        Dim device As New FileStream(name, FileMode.CreateNew, FileAccess.ReadWrite, FileShare.ReadWrite Or FileShare.Delete, 1)
        Dim record As New OpenDevice
        record.Handle = New WeakReference(device.SafeFileHandle)
        record.Reports = New FileStream(name, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete, 1)
        File.Delete(name)
        Dim handle As SafeFileHandle = device.SafeFileHandle
        ' The handle belongs to the caller from now on; this stream must not close it when it is collected.
        GC.SuppressFinalize(device)
        OpenDevices.Add(record)
        LastError = 0
        Return handle
    End Function

    ''' <summary>True for an open handle on the module's interface while the module firmware runs.</summary>
    Friend Shared Function IsDeviceHandle(handle As SafeFileHandle) As Boolean
        DeliverReports()
        LastError = 6 ' ERROR_INVALID_HANDLE
        If handle Is Nothing OrElse handle.IsInvalid OrElse handle.IsClosed Then Return False
        For Each record As OpenDevice In OpenDevices
            If record.Handle.Target Is handle Then
                If CaptureModule.Instance.Mode <> BootMode.Firmware Then
                    LastError = 1167 ' ERROR_DEVICE_NOT_CONNECTED
                    Return False
                End If
                LastError = 0
                Return True
            End If
        Next
        Return False
    End Function

    ' Hands the output reports written on every open handle to the module, keeps its last reply, and forgets the
    ' handles that were closed or dropped.
    Private Shared Sub DeliverReports()
        For Each record As OpenDevice In OpenDevices.ToArray()
            Dim handle As SafeFileHandle = TryCast(record.Handle.Target, SafeFileHandle)
            Dim report(ReportLength - 1) As Byte
            While record.Reports.Length - record.Done >= ReportLength
                record.Reports.Position = record.Done
                Dim count As Integer = 0
                Do
                    Dim got As Integer = record.Reports.Read(report, count, ReportLength - count)
                    If got = 0 Then Exit Do
                    count += got
                Loop While count < ReportLength
                record.Done += ReportLength
                Dim request(ReportLength - 2) As Byte
                Array.Copy(report, 1, request, 0, request.Length)
                Dim reply As Byte() = CaptureModule.Instance.HandleReport(request)
                If reply IsNot Nothing Then
                    _lastReply = reply
                    _replyWaiting = True
                End If
            End While
            If handle Is Nothing OrElse handle.IsClosed Then
                record.Reports.Dispose()
                OpenDevices.Remove(record)
            End If
        Next
    End Sub

End Class
