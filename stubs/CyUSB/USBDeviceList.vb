' Stand-in for Cypress CyUSB.dll (CyUSB.NET): CyConst, USBDeviceList and USBEventArgs. The list holds the FX3 boot
' device of the simulated module (ModuleStandIn.CaptureModule) while the module runs its ROM bootloader or the boot
' programmer, and nothing while the module firmware runs.

Public Class CyConst
    Public Const DEVICES_CYUSB As Byte = 1

    Friend Shared ClassGuid As Guid

    ''' <summary>
    ''' Sets the interface GUID of the driver whose devices the lists enumerate.
    ''' </summary>
    Public Shared Sub SetClassGuid(ByVal guid As String)
        ClassGuid = New Guid(guid)
    End Sub
End Class

Public Class USBEventArgs
    Inherits EventArgs
End Class

''' <summary>
''' A live list: it is enumerated again from the module's state whenever it is read, and raises DeviceRemoved and
''' DeviceAttached, on the thread that built it, when the module re-enumerates.
''' </summary>
Public Class USBDeviceList
    Implements IEnumerable

    Public Event DeviceAttached As EventHandler
    Public Event DeviceRemoved As EventHandler

    Private ReadOnly mMask As Byte
    Private ReadOnly mContext As Threading.SynchronizationContext
    Private ReadOnly mThreadId As Integer
    Private mAnnounced As BootMode
    Private mFx3 As CyFX3Device

    Public Sub New(ByVal deviceMask As Byte)
        mMask = deviceMask
        mContext = Threading.SynchronizationContext.Current
        mThreadId = Threading.Thread.CurrentThread.ManagedThreadId
        mAnnounced = ListedMode()
        AddHandler CaptureModule.Instance.ModeChanged, AddressOf Module_ModeChanged
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return Devices().Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As USBDevice
        Get
            Return Devices()(index)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Devices().GetEnumerator()
    End Function

    ''' <summary>
    ''' The module mode as this list sees it; Firmware stands for "no CyUSB device".
    ''' </summary>
    Private Function ListedMode() As BootMode
        If (mMask And CyConst.DEVICES_CYUSB) = 0 Then Return BootMode.Firmware
        Return CaptureModule.Instance.Mode
    End Function

    ' The same device object is kept while the module stays in one mode, so a selected tree node stays valid.
    Private Function Devices() As List(Of USBDevice)
        Dim mode As BootMode = ListedMode()
        If mode = BootMode.Firmware Then
            mFx3 = Nothing
        ElseIf mFx3 Is Nothing OrElse mFx3.Mode <> mode Then
            mFx3 = New CyFX3Device(mode)
        End If
        Dim found As New List(Of USBDevice)
        If mFx3 IsNot Nothing Then found.Add(mFx3)
        Return found
    End Function

    Private Sub Module_ModeChanged(ByVal sender As Object, ByVal e As EventArgs)
        If mContext IsNot Nothing AndAlso Threading.Thread.CurrentThread.ManagedThreadId <> mThreadId Then
            mContext.Post(AddressOf Announce, Nothing)
        Else
            Announce(Nothing)
        End If
    End Sub

    ' A re-enumeration is a removal of the old device followed by the arrival of the new one.
    Private Sub Announce(ByVal state As Object)
        Dim was As BootMode = mAnnounced
        Dim now As BootMode = ListedMode()
        If now = was Then Exit Sub
        mAnnounced = now
        If was <> BootMode.Firmware Then RaiseEvent DeviceRemoved(Me, New USBEventArgs)
        If now <> BootMode.Firmware Then RaiseEvent DeviceAttached(Me, New USBEventArgs)
    End Sub
End Class
