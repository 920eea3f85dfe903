''' <summary>
''' The packet rules of HIDCommand that every device job rests on: the Build* layouts, the message
''' id sequence and the checks ParseDeviceAnswer makes on a reply.
''' </summary>
Public Class HIDCommandTests

    <Fact>
    Public Sub BuildLayouts()
        ' Each Build call takes the next message id, so byte 0 runs from 1 to 16 down this list;
        ' byte 1 is the command and byte 2 counts the bytes that follow, such as 1 for the lone
        ' register of an FX3 read.
        Dim c As New USB3Debugger.HIDCommand
        Assert.Equal(New Byte() {1, 9, 1, &H2}, c.BuildGetFX3Register(2))
        Assert.Equal(New Byte() {2, 8, 2, &HEF, 4}, c.BuildSetFX3Register(&HEF, 4))
        Assert.Equal(New Byte() {3, 1, 3, &H68, 7, 1}, c.BuildGetI2CRegister(&H68, 7))
        Assert.Equal(New Byte() {4, 0, 3, &HDE, 0, &HC7}, c.BuildSetI2CRegister(&HDE, 0, &HC7))
        ' Addresses go high byte first in four bytes, and 0x127FF00 comes out as 00 27 FF 00, so
        ' only the low three bytes reach the packet.
        Assert.Equal(New Byte() {5, 3, 5, 0, &H27, &HFF, 0, 59}, c.BuildReadSPIEEPROMFX3(&H127FF00UL, 59))
        Assert.Equal(New Byte() {6, 2, 6, 0, &H1E, 0, 0, &HAA, &H55}, c.BuildWriteSPIEEPROMFX3(&H1E0000UL, New Byte() {&HAA, &H55}))
        ' The sector number takes two bytes, high byte first, so sector 30 gives 0, 30.
        Assert.Equal(New Byte() {7, 4, 2, 0, 30}, c.BuildEraseEEPROMSectorSPIFX3(30))
        Assert.Equal(New Byte() {8, 16, 2, 0, 30}, c.BuildEraseWipEEPROMSectorSPIFX3(30))
        ' FPGA reads force bit 0 of the control byte and clamp the length; writes clear bit 0.
        Assert.Equal(New Byte() {9, 7, 5, 3, 4, 58}, c.BuildReadFPGA(2, 4, 64))
        ' The seventy data bytes are cut so the report is 64 bytes long; its length byte is 61,
        ' which is 64 less the three header bytes.
        Dim w = c.BuildWriteFPGA(&H11, 1, New Byte(69) {})
        Assert.Equal(64, w.Length)
        Assert.Equal(New Byte() {10, 6, 61, &H10, 1}, w.Take(5).ToArray())
        ' Length 7 is the four bytes after the length byte plus the three data bytes.
        Assert.Equal(New Byte() {11, 10, 7, 0, 0, 0, 0, &H6C, &H73, &HD}, c.BuildWriteUart(0, New Byte() {&H6C, &H73, &HD}))
        Assert.Equal(New Byte() {12, 11, 5, 0, 0, 0, 0, 50}, c.BuildReadUart(0, 50))
        Assert.Equal(New Byte() {13, 13, 5, 0, 0, 1, &H23, 2}, c.BuildReadSDI(&H123, 2))
        Assert.Equal(New Byte() {14, 12, 7, 0, 0, 1, &H23, &H12, &H34, 0}, c.BuildWriteSDI(&H123, New Byte() {&H12, &H34, 0}))
        Assert.Equal(New Byte() {15, 15, 5, 0, 0, 0, 0, 50}, c.BuildReadDesc(0, 50))
        Assert.Equal(New Byte() {16, 14, 6, 0, 0, 0, 0, &H41, &H42}, c.BuildWriteDesc(0, New Byte() {&H41, &H42}))
    End Sub

    <Fact>
    Public Sub MessageIdRunsFromOneTo255AndSkipsZero()
        Dim c As New USB3Debugger.HIDCommand
        Dim ids As New List(Of Byte)
        ' The 256 reads make the sequence wrap once, so the last id shows what follows 255.
        For i = 1 To 256
            ids.Add(c.MessageId)
        Next
        Assert.Equal(CByte(1), ids(0))
        Assert.Equal(CByte(255), ids(254))
        Assert.Equal(CByte(1), ids(255))
        Assert.DoesNotContain(CByte(0), ids)
    End Sub

    <Fact>
    Public Sub ParseDeviceAnswerChecksIdCommandLengthAndStatus()
        Dim c As New USB3Debugger.HIDCommand
        Dim data As Byte() = Nothing
        Dim NoReply = USB3Debugger.HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
        ' Nothing built yet: every reply is rejected.
        Assert.Equal(NoReply, c.ParseDeviceAnswer(New Byte() {1, 9, 2, 0, 7}, data))
        ' Building sets the id and command that a reply must echo, here id 1 and command 9.
        c.BuildGetFX3Register(0)
        Assert.Equal(NoReply, c.ParseDeviceAnswer(Nothing, data))
        ' Three bytes hold only the header, with no status byte after it.
        Assert.Equal(NoReply, c.ParseDeviceAnswer(New Byte() {1, 9, 2}, data))
        Assert.Equal(NoReply, c.ParseDeviceAnswer(New Byte() {2, 9, 2, 0, 7}, data))
        Assert.Equal(NoReply, c.ParseDeviceAnswer(New Byte() {1, 8, 2, 0, 7}, data))
        ' The length counts the status byte, so a length of 0 is refused.
        Assert.Equal(NoReply, c.ParseDeviceAnswer(New Byte() {1, 9, 0, 0, 7}, data))
        Assert.Equal(NoReply, c.ParseDeviceAnswer(New Byte() {1, 9, 1, 13}, data))
        Assert.Null(data)
        ' A device error is handed on and leaves the data alone.
        Assert.Equal(USB3Debugger.HIDCommand.ErrorCode.HID_REG_ACCES_NOT_SUPPORTED, c.ParseDeviceAnswer(New Byte() {1, 9, 2, 11, 7}, data))
        Assert.Null(data)
        ' Length 3 covers the status byte and two data bytes, so data gets 7, 2 and the trailing
        ' 99 is dropped.
        Assert.Equal(USB3Debugger.HIDCommand.ErrorCode.HID_ACK, c.ParseDeviceAnswer(New Byte() {1, 9, 3, 0, 7, 2, 99}, data))
        Assert.Equal(New Byte() {7, 2}, data)
        ' A write ACK carries no data, and the caller's buffer is kept.
        Assert.Equal(USB3Debugger.HIDCommand.ErrorCode.HID_ACK, c.ParseDeviceAnswer(New Byte() {1, 9, 1, 0}, data))
        Assert.Equal(New Byte() {7, 2}, data)
        ' After clear no command is pending, so even the ACK accepted just above is refused.
        c.clear()
        Assert.Equal(NoReply, c.ParseDeviceAnswer(New Byte() {1, 9, 1, 0}, data))
    End Sub
End Class
