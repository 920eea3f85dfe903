' Stand-in for Cypress CyUSB.dll (CyUSB.NET): USBDevice, CyUSBDevice, CyFX3Device and the firmware download enums.
' The CyFX3Device is the simulated module's FX3 (ModuleStandIn.CaptureModule) as the CyUSB driver sees it: its ROM
' bootloader (VID 04B4, PID 00F3) or the Cypress boot programmer running in its RAM (PID 4720).

Public Enum FX3_FWDWNLOAD_MEDIA_TYPE
    RAM = 1
    I2CE2PROM
    SPIFLASH
End Enum

Public Enum FX3_FWDWNLOAD_ERROR_CODE
    SUCCESS = 0
    FAILED
End Enum

Public MustInherit Class USBDevice
    Private ReadOnly mFriendlyName As String

    Protected Sub New(ByVal friendlyName As String)
        mFriendlyName = friendlyName
    End Sub

    Public ReadOnly Property FriendlyName As String
        Get
            Return mFriendlyName
        End Get
    End Property

    ''' <summary>
    ''' A node for the device tree; its Tag is the device, whose ToString is the description.
    ''' </summary>
    Public ReadOnly Property Tree As System.Windows.Forms.TreeNode
        Get
            Dim node As New System.Windows.Forms.TreeNode(mFriendlyName)
            node.Tag = Me
            Return node
        End Get
    End Property
End Class

Public Class CyUSBDevice
    Inherits USBDevice

    Private ReadOnly mVendorID As UShort
    Private ReadOnly mProductID As UShort

    Friend Sub New(ByVal friendlyName As String, ByVal vendorID As UShort, ByVal productID As UShort)
        MyBase.New(friendlyName)
        mVendorID = vendorID
        mProductID = productID
    End Sub

    Public ReadOnly Property ProductID As UShort
        Get
            Return mProductID
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "<DEVICE>" & vbCrLf &
            "  FriendlyName=""" & FriendlyName & """" & vbCrLf &
            "  VendorID=""" & mVendorID.ToString("X4") & """" & vbCrLf &
            "  ProductID=""" & mProductID.ToString("X4") & """" & vbCrLf &
            "  DriverGUID=""" & CyConst.ClassGuid.ToString("B").ToUpperInvariant() & """" & vbCrLf &
            "</DEVICE>"
    End Function
End Class

Public Class CyFX3Device
    Inherits CyUSBDevice

    Private Const BootProgrammerFile As String = "CyBootProgrammer.img"
    Private Const SectorSize As Integer = &H10000

    Private ReadOnly mMode As BootMode

    Friend Sub New(ByVal mode As BootMode)
        MyBase.New(If(mode = BootMode.Bootloader, "Cypress FX3 USB BootLoader Device", "Cypress FX3 USB BootProgrammer Device"),
                   &H4B4US, If(mode = BootMode.Bootloader, &HF3US, &H4720US))
        mMode = mode
    End Sub

    ''' <summary>
    ''' What the FX3 ran when it enumerated as this device.
    ''' </summary>
    Friend ReadOnly Property Mode As BootMode
        Get
            Return mMode
        End Get
    End Property

    ' The device is gone once the module runs something else.
    Private Function Present() As Boolean
        Return CaptureModule.Instance.Mode = mMode
    End Function

    Public Function IsBootLoaderRunning() As Boolean
        Return Present() AndAlso mMode = BootMode.Bootloader
    End Function

    ''' <summary>
    ''' RAM: the bootloader runs the image; the boot programmer image re-enumerates as PID 4720, any other image is the
    ''' module firmware. SPIFLASH: the boot programmer erases the sectors the image covers, writes it from address 0 and
    ''' resets the FX3, which boots from the flash.
    ''' </summary>
    Public Function DownloadFw(ByVal fileName As String, ByVal media As FX3_FWDWNLOAD_MEDIA_TYPE) As FX3_FWDWNLOAD_ERROR_CODE
        Dim image As Byte() = ReadImage(fileName)
        If image Is Nothing OrElse Not Present() Then Return FX3_FWDWNLOAD_ERROR_CODE.FAILED
        Dim fx3 As CaptureModule = CaptureModule.Instance

        If media = FX3_FWDWNLOAD_MEDIA_TYPE.RAM AndAlso mMode = BootMode.Bootloader Then
            If String.Equals(IO.Path.GetFileName(fileName), BootProgrammerFile, StringComparison.OrdinalIgnoreCase) Then
                fx3.RunBootProgrammer()
            Else
                fx3.RunFirmware()
            End If
            Return FX3_FWDWNLOAD_ERROR_CODE.SUCCESS
        End If

        ' The module has no I2C boot EEPROM, and only the boot programmer writes the flash.
        Dim flash As Byte() = fx3.Flash
        If media <> FX3_FWDWNLOAD_MEDIA_TYPE.SPIFLASH OrElse mMode <> BootMode.BootProgrammer OrElse image.Length > flash.Length Then
            Return FX3_FWDWNLOAD_ERROR_CODE.FAILED
        End If
        Dim erased As Integer = Math.Min(flash.Length, ((image.Length + SectorSize - 1) \ SectorSize) * SectorSize)
        For i As Integer = 0 To erased - 1
            flash(i) = &HFF
        Next
        Buffer.BlockCopy(image, 0, flash, 0, image.Length)
        fx3.Reset()
        Return FX3_FWDWNLOAD_ERROR_CODE.SUCCESS
    End Function

    Public Function GetFwErrorString(ByVal code As FX3_FWDWNLOAD_ERROR_CODE) As String
        If code = FX3_FWDWNLOAD_ERROR_CODE.SUCCESS Then Return "Succeeded"
        Return "Failed"
    End Function

    ''' <summary>
    ''' Returns the file's bytes if it is an FX3 boot image: "CY", control byte with bit 0 clear, type 0xB0, sections of
    ''' (length in words, load address, data words) ended by a zero length and the entry address, then the sum of all
    ''' data words. Bytes after the checksum are allowed (a full-flash image carries more data behind the FX3 image).
    ''' Returns Nothing for a missing or malformed file.
    ''' </summary>
    Private Shared Function ReadImage(ByVal fileName As String) As Byte()
        If Not IO.File.Exists(fileName) Then Return Nothing
        Dim b As Byte() = IO.File.ReadAllBytes(fileName)
        If b.Length < 4 OrElse b(0) <> AscW("C"c) OrElse b(1) <> AscW("Y"c) OrElse (b(2) And 1) <> 0 OrElse b(3) <> &HB0 Then
            Return Nothing
        End If
        Dim pos As Integer = 4
        Dim sum As ULong = 0
        Do
            If pos + 8 > b.Length Then Return Nothing
            Dim words As UInteger = BitConverter.ToUInt32(b, pos)
            pos += 8
            If words = 0 Then Exit Do
            If words > (b.Length - pos) \ 4 Then Return Nothing
            For i As Integer = 1 To CInt(words)
                sum += BitConverter.ToUInt32(b, pos)
                pos += 4
            Next
        Loop
        If pos + 4 > b.Length OrElse BitConverter.ToUInt32(b, pos) <> (sum And &HFFFFFFFFUL) Then Return Nothing
        Return b
    End Function
End Class
