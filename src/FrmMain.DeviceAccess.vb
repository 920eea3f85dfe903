' Drives a USB3 device from the main form by turning each request into a command report,
' exchanging it, and turning the reply into an HIDCommand.ErrorCode. Every accessor follows the
' same path: Me.CommandBuilder builds the command bytes, ExchangeReport sends them with
' SendReports and reads the reply with ReadFromDevice, and CommandBuilder.ParseDeviceAnswer
' decodes the status and any payload. The line-rate and frame-rate helpers at the end are built on
' top of these register reads. They read several byte-wide registers one after another and combine
' the bytes into a single number. Unexpected exceptions are shown in a message box in the exchange
' and accessor layers, while the validators and rate helpers just return False.
Imports CyUSB
Imports DirectShowLib
Imports DirectShowLib.SMPTE
Imports VBLibraries.Utils


Partial Friend Class FrmMain
    Inherits Form

#Region "Private subroutines"

    ''' <summary>
    ''' Given a Command to schedule, receive answer
    ''' </summary>
    ''' <param name="Command">Must be an array length equal to HID_COMMAND_LENGTH</param>
    ''' <param name="Answer">Must be an (empty) array length equal to HID_COMMAND_LENGTH</param>
    ''' <returns>true if command replied correctly</returns>
    Private Function ExchangeReport(ByVal Command As Byte(), ByRef Answer As Byte()) As Boolean
        ' The send must succeed before a read is attempted, so a failed send never leaves a stale
        ' reply in Answer. Answer is ByRef so ReadFromDevice can fill or replace the caller's
        ' buffer.
        Try
            If SendReports(Command) Then
                ExchangeReport = ReadFromDevice(Answer)
            Else
                ExchangeReport = False
            End If
        Catch ex As Exception
            ' Any exception from the send or the read is shown to the user and reported as a
            ' failed exchange, so callers only have to test the Boolean.
            MsgBox(ex.ToString, , )
            ExchangeReport = False
        End Try
    End Function

    ''' <summary>
    ''' String validity checking: must be a hexa number &lt;= 0xFF
    ''' </summary>
    ''' <param name="HexString">original string (length must be &lt;= 2)</param>
    ''' <param name="Cleanup">destination string (after cleanup)</param>
    ''' <returns>true if HexString is an hexadecimal number in the byte range</returns>
    Private Function ValidateHexStringisByte(ByVal HexString As String, ByRef Cleanup As String) As Boolean
        ' Double holds the parsed value so the same range test pattern works for byte, short and
        ' caller-supplied limits.
        Dim tmpHex As Double
        Try
            ' Cleanup is assigned before validation, so the caller receives the uppercased,
            ' space-stripped text even when the function returns False. Example: " f f" becomes
            ' "FF".
            Cleanup = RemoveSpace(HexString.ToUpper)

            If Not IsHexadecimalString(Cleanup) Then
                Return False
            End If

            ' Check range
            tmpHex = CType(("&H" & Cleanup), Double)
            If (tmpHex < 0 Or tmpHex > 255) Then
                Return False
            End If

            Return True
        Catch ex As Exception
            ' A conversion failure, such as an overlong value or a Nothing input that fails at
            ' ToUpper, is reported as invalid rather than raised.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' String validity checking: must be a hexa number &lt;= 0xFFFF
    ''' </summary>
    ''' <param name="HexString">original string (length must be &lt;= 4)</param>
    ''' <param name="Cleanup">destination string (after cleanup)</param>
    ''' <returns>true if HexString is an hexadecimal number in the short range signed</returns>
    ''' <remarks>Please use this for short hexa string representation (x0000 to xFFFF)</remarks>
    Private Function ValidateHexStringisShort(ByVal HexString As String, ByRef Cleanup As String) As Boolean
        Dim tmpHex As Double
        Try
            ' Same cleanup as the byte check; only the upper bound differs. Example: "FFFF" gives
            ' 65535 and passes, while "10000" gives 65536 and fails.
            Cleanup = RemoveSpace(HexString.ToUpper)

            If Not IsHexadecimalString(Cleanup) Then
                Return False
            End If

            ' Check range
            tmpHex = CType(("&H" & Cleanup), Double)
            If (tmpHex < 0 Or tmpHex > 65535) Then
                Return False
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' String validity checking: must be a hexa number &lt;= byte size
    ''' after conversion
    ''' </summary>
    ''' <param name="HexString">original string</param>
    ''' <param name="Cleanup">destination string (cleanup)</param>
    ''' <param name="Max">Maximum value (in ulong of number to be tested again</param>
    ''' <returns>true if HexString is an hexadecimal number in the byte range</returns>
    Private Function ValidateHexStringisUnsigned(ByVal HexString As String, ByRef Cleanup As String, ByVal Max As ULong) As Boolean
        Dim tmpHex As Double
        Try
            ' Cleanup mirrors the other validators, but the upper limit comes from Max. Max is
            ' widened to Double for the comparison.
            Cleanup = RemoveSpace(HexString.ToUpper)

            If Not IsHexadecimalString(Cleanup) Then
                Return False
            End If

            ' Check range
            tmpHex = CType(("&H" & Cleanup), Double)
            ' Example: with Max = 4095, "FFF" (4095) passes and "1000" (4096) fails.
            If (tmpHex < 0 Or tmpHex > Max) Then
                Return False
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


#End Region

    ''' <summary>
    ''' Turns a device or application status code into a single message box. AccessType only affects
    ''' the wording for HID_REG_ACCES_NOT_SUPPORTED.
    ''' </summary>
    Private Sub MessageBoxHIDErrorCode(ByVal code As HIDCommand.ErrorCode, Optional ByVal AccessType As RequestType = RequestType.Unspecified)
        Dim MsgStr As String = "USB3 device return: "

        Select Case code
            Case HIDCommand.ErrorCode.HID_ACK
                MsgStr = MsgStr & "Acknoledge."
            Case HIDCommand.ErrorCode.HID_BAD_ADDR
                MsgStr = MsgStr & "Bad Address"
            Case HIDCommand.ErrorCode.HID_BAD_CMD_NUM
                MsgStr = MsgStr & "Invalid commnad number"
            Case HIDCommand.ErrorCode.HID_BAD_LENGTH
                MsgStr = MsgStr & "Invalid Primitive Length"
            Case HIDCommand.ErrorCode.HID_BUSY
                MsgStr = MsgStr & "Busy"
            Case HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
                ' Unlike the device-reported codes, this case and the two application-side cases
                ' below replace the prefix. The message then no longer claims the device returned
                ' it.
                MsgStr = "No response receive from HID device or answer is invalid!"
            Case HIDCommand.ErrorCode.HID_PC_EXCEPTION
                MsgStr = "Application has encounter an unknown error"
            Case HIDCommand.ErrorCode.HID_TOO_BAD
                MsgStr = MsgStr & "Too Bad"
            Case HIDCommand.ErrorCode.HID_BAD_DATA_LENGTH
                MsgStr = MsgStr & "Bad Data request Length!"
            Case HIDCommand.ErrorCode.HID_SPI_FAIL
                MsgStr = MsgStr & "SPI communication has failed!"
            Case HIDCommand.ErrorCode.HID_I2C_NO_ANSWER
                MsgStr = MsgStr & "No answer received from target I2C device!"
            Case HIDCommand.ErrorCode.HID_I2C_COMM_FAILED
                MsgStr = MsgStr & "I2C communication has failed!"
            Case HIDCommand.ErrorCode.HID_NOT_SUPPORTED
                MsgStr = MsgStr & "This feature is currently not supported!"
            Case HIDCommand.ErrorCode.HID_REG_ACCES_NOT_SUPPORTED
                ' Read and Write get specific wording; Unspecified and any other value fall
                ' through to the generic sentence.
                If (AccessType = RequestType.Read) Then
                    MsgStr = MsgStr & "This register cannot be read!"
                ElseIf (AccessType = RequestType.Write) Then
                    MsgStr = MsgStr & "This register cannot be written."
                Else
                    MsgStr = MsgStr & "This request access type is not supported."
                End If
            Case HIDCommand.ErrorCode.HID_FPGA_NOT_CONFIGURED
                MsgStr = MsgStr & "The FPGA does not appear to be configured!"


            ' Any code not listed, including values added to the enum later, is shown as an
            ' unknown application error.
            Case Else
                MsgStr = "Application has encounter an unknown error"
        End Select

        MsgBox(MsgStr, MsgBoxStyle.OkOnly)
    End Sub


    'Manage FX3 Register
    Public Function GetFX3Register(ByVal Register As Byte, ByRef RegisterValue As Byte) As HIDCommand.ErrorCode
        Try
            Dim Command As Byte()
            Dim Answer As Byte() = Nothing
            Dim tmpregisterValue As Byte()

            ' The register number is encoded into a command by the builder; this method only
            ' handles exchanging it and decoding the reply.
            Command = Me.CommandBuilder.BuildGetFX3Register(Register)

            If ExchangeReport(Command, Answer) Then
                tmpregisterValue = Nothing
                ' The parser fills tmpregisterValue with the reply payload.
                Dim t As HIDCommand.ErrorCode = Me.CommandBuilder.ParseDeviceAnswer(Answer, tmpregisterValue)
                ' RegisterValue is written only on HID_ACK, and only from the first payload byte.
                ' On any other status the caller's variable keeps its previous value, so callers
                ' must check the returned code before using it.
                If (t = HIDCommand.ErrorCode.HID_ACK) Then
                    RegisterValue = tmpregisterValue(0)
                End If
                Return t
            Else
                ' A failed send or read is reported as HID_NO_RESPONSE_OR_INVALID, distinct from
                ' an exception, which becomes HID_PC_EXCEPTION.
                Return HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , )
            Return HIDCommand.ErrorCode.HID_PC_EXCEPTION
        End Try
    End Function

    Public Function SetFX3Register(ByVal Register As Byte, ByVal Value As Byte) As HIDCommand.ErrorCode
        Try
            Dim Command As Byte()
            Dim Answer As Byte() = Nothing

            Command = Me.CommandBuilder.BuildSetFX3Register(Register, Value)

            If ExchangeReport(Command, Answer) Then
                ' Writes carry no payload back, so the single-argument parser overload only
                ' extracts the status code.
                Return Me.CommandBuilder.ParseDeviceAnswer(Answer)
            Else
                Return HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , )
            Return HIDCommand.ErrorCode.HID_PC_EXCEPTION
        End Try
    End Function

    'I2C FX3
    Public Function GetFX3I2CRegister(ByVal I2CAddress As Byte, _
                                      ByVal Register As Byte, _
                                      ByRef RegisterValue As Byte) As HIDCommand.ErrorCode
        Try
            Dim Command As Byte()
            Dim Answer As Byte() = Nothing
            Dim tmpregisterValue As Byte()

            ' Same exchange and ACK-gated copy as GetFX3Register, but the command addresses a
            ' register on an I2C device identified by I2CAddress.
            Command = Me.CommandBuilder.BuildGetI2CRegister(I2CAddress, Register)

            If ExchangeReport(Command, Answer) Then
                tmpregisterValue = Nothing
                Dim t As HIDCommand.ErrorCode = Me.CommandBuilder.ParseDeviceAnswer(Answer, tmpregisterValue)
                If (t = HIDCommand.ErrorCode.HID_ACK) Then
                    RegisterValue = tmpregisterValue(0)
                End If
                Return t
            Else
                Return HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , )
            Return HIDCommand.ErrorCode.HID_PC_EXCEPTION
        End Try
    End Function

    Public Function SetFX3I2CRegister(ByVal I2CAddress As Byte, _
                                      ByVal Register As Byte, _
                                      ByVal Value As Byte) As HIDCommand.ErrorCode
        Try
            Dim Command As Byte()
            Dim Answer As Byte() = Nothing

            ' Single-byte I2C register write. The status comes back from the parser; no data is
            ' returned.
            Command = Me.CommandBuilder.BuildSetI2CRegister(I2CAddress, Register, Value)

            If ExchangeReport(Command, Answer) Then
                Return Me.CommandBuilder.ParseDeviceAnswer(Answer)
            Else
                Return HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , )
            Return HIDCommand.ErrorCode.HID_PC_EXCEPTION
        End Try
    End Function

    ''' <summary>
    ''' Multi-byte I2C write: the whole Value array is handed to the builder, so any length limit is
    ''' enforced there or by the device.
    ''' </summary>
    Public Function SetFX3I2CWrite(ByVal I2CAddress As Byte, _
                                      ByVal Register As Byte, _
                                      ByVal Value As Byte()) As HIDCommand.ErrorCode
        Try
            Dim Command As Byte()
            Dim Answer As Byte() = Nothing

            Command = Me.CommandBuilder.BuildI2CWrite(I2CAddress, Register, Value)

            If ExchangeReport(Command, Answer) Then
                Return Me.CommandBuilder.ParseDeviceAnswer(Answer)
            Else
                Return HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , )
            Return HIDCommand.ErrorCode.HID_PC_EXCEPTION
        End Try
    End Function

    ' EEPROM
    Public Function ReadSPIEEPROM(ByVal Address As ULong, ByVal Len As Byte, ByRef Data As Byte()) As HIDCommand.ErrorCode
        Try
            Dim Command As Byte()
            Dim Answer As Byte() = Nothing

            ' Len is a Byte, so one read requests at most 255 bytes. Larger ranges need several
            ' calls with advancing Address.
            Command = Me.CommandBuilder.BuildReadSPIEEPROMFX3(Address, Len)

            If ExchangeReport(Command, Answer) Then
                ' Data is passed straight to the parser. Whatever it assigns, the payload or
                ' otherwise, reaches the caller even when the status is not HID_ACK.
                Return Me.CommandBuilder.ParseDeviceAnswer(Answer, Data)
            Else
                Return HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , )
            Return HIDCommand.ErrorCode.HID_PC_EXCEPTION
        End Try
    End Function

    Public Function WriteSPIEEPROM(ByVal Address As ULong, ByVal Data As Byte()) As HIDCommand.ErrorCode
        Try
            Dim Command As Byte()
            Dim Answer As Byte() = Nothing

            ' Address and the whole Data array go into one command, so the builder or device
            ' limits how much can be written per call.
            Command = Me.CommandBuilder.BuildWriteSPIEEPROMFX3(Address, Data)

            If ExchangeReport(Command, Answer) Then
                ' A throwaway buffer makes the parser use its payload-returning overload. The
                ' payload is ignored and only the status is kept.
                Dim bullshit As Byte() = Nothing
                Return Me.CommandBuilder.ParseDeviceAnswer(Answer, bullshit)
            Else
                Return HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , )
            Return HIDCommand.ErrorCode.HID_PC_EXCEPTION
        End Try
    End Function

    Public Function EraseSPISector(ByVal Sector As Byte) As HIDCommand.ErrorCode
        Try
            Dim Command As Byte()
            Dim Answer As Byte() = Nothing

            ' Sector is a Byte, so sectors 0 to 255 can be addressed. Whether the erase completes
            ' before the reply depends on the device.
            Command = Me.CommandBuilder.BuildEraseEEPROMSectorSPIFX3(Sector)

            If ExchangeReport(Command, Answer) Then
                Dim bullshit As Byte() = Nothing
                Return Me.CommandBuilder.ParseDeviceAnswer(Answer, bullshit)
            Else
                Return HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , )
            Return HIDCommand.ErrorCode.HID_PC_EXCEPTION
        End Try
    End Function

    Public Function EraseWipSPISector(ByVal Sector As Byte) As HIDCommand.ErrorCode
        Try
            Dim Command As Byte()
            Dim Answer As Byte() = Nothing

            ' Same exchange as EraseSPISector, but with the builder's Wip erase command. The
            ' status handling is identical.
            Command = Me.CommandBuilder.BuildEraseWipEEPROMSectorSPIFX3(Sector)

            If ExchangeReport(Command, Answer) Then
                Dim bullshit As Byte() = Nothing
                Return Me.CommandBuilder.ParseDeviceAnswer(Answer, bullshit)
            Else
                Return HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , )
            Return HIDCommand.ErrorCode.HID_PC_EXCEPTION
        End Try
    End Function


    Public Function SetFPGARegister(ByVal Control As Byte, _
                                  ByVal Register As Byte, _
                                  ByVal Value As Byte) As HIDCommand.ErrorCode
        Try
            Dim Command As Byte()
            ' BuildWriteFPGA takes an array, so the single value is wrapped in a one-element
            ' array. The Control byte is passed through unchanged.
            Dim ByteArray(0) As Byte
            Dim Answer As Byte() = Nothing

            ByteArray(0) = Value
            Command = Me.CommandBuilder.BuildWriteFPGA(Control, Register, ByteArray)

            If ExchangeReport(Command, Answer) Then
                Return Me.CommandBuilder.ParseDeviceAnswer(Answer)
            Else
                Return HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , )
            Return HIDCommand.ErrorCode.HID_PC_EXCEPTION
        End Try
    End Function

    Public Function GetFPGARegister(ByVal Control As Byte, _
                                    ByVal Register As Byte, _
                                    ByRef RegisterValue As Byte) As HIDCommand.ErrorCode
        Try
            Dim Command As Byte()
            Dim Answer As Byte() = Nothing
            Dim tmpregisterValue As Byte()

            ' Requests exactly one byte. The ACK check below then copies element 0 of the payload
            ' into RegisterValue.
            Command = Me.CommandBuilder.BuildReadFPGA(Control, Register, 1)

            If ExchangeReport(Command, Answer) Then
                tmpregisterValue = Nothing
                Dim t As HIDCommand.ErrorCode = Me.CommandBuilder.ParseDeviceAnswer(Answer, tmpregisterValue)
                If (t = HIDCommand.ErrorCode.HID_ACK) Then
                    ' As with the FX3 read, RegisterValue is left untouched unless the device
                    ' acknowledged.
                    RegisterValue = tmpregisterValue(0)
                End If
                Return t
            Else
                Return HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , )
            Return HIDCommand.ErrorCode.HID_PC_EXCEPTION
        End Try
    End Function

    ' Uart function
    Public Function ReadUart(ByVal Address As ULong, ByVal Len As Byte, ByRef Data As Byte()) As HIDCommand.ErrorCode
        Try
            Dim Command As Byte()
            Dim Answer As Byte() = Nothing

            ' Same read pattern as ReadSPIEEPROM, using the UART command. Data is whatever the
            ' parser assigns.
            Command = Me.CommandBuilder.BuildReadUart(Address, Len)

            If ExchangeReport(Command, Answer) Then
                Return Me.CommandBuilder.ParseDeviceAnswer(Answer, Data)
            Else
                Return HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , )
            Return HIDCommand.ErrorCode.HID_PC_EXCEPTION
        End Try
    End Function

    Public Function WriteUart(ByVal Address As ULong, ByVal Data As Byte()) As HIDCommand.ErrorCode
        Try
            Dim Command As Byte()
            Dim Answer As Byte() = Nothing

            ' The status is decoded through a throwaway payload buffer, as in the other write
            ' helpers.
            Command = Me.CommandBuilder.BuildWriteUart(Address, Data)

            If ExchangeReport(Command, Answer) Then
                Dim bullshit As Byte() = Nothing
                Return Me.CommandBuilder.ParseDeviceAnswer(Answer, bullshit)
            Else
                Return HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , )
            Return HIDCommand.ErrorCode.HID_PC_EXCEPTION
        End Try
    End Function


    ' desc function
    Public Function ReadDescriptor(ByVal Address As ULong, ByVal Len As Byte, ByRef Data As Byte()) As HIDCommand.ErrorCode
        Try
            Dim Command As Byte()
            Dim Answer As Byte() = Nothing

            ' Descriptor reads follow the same Address and Len scheme, with Len capped at 255 by
            ' its Byte type.
            Command = Me.CommandBuilder.BuildReadDesc(Address, Len)

            If ExchangeReport(Command, Answer) Then
                Return Me.CommandBuilder.ParseDeviceAnswer(Answer, Data)
            Else
                Return HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , )
            Return HIDCommand.ErrorCode.HID_PC_EXCEPTION
        End Try
    End Function

    Public Function WriteDescriptor(ByVal Address As ULong, ByVal Data As Byte()) As HIDCommand.ErrorCode
        Try
            Dim Command As Byte()
            Dim Answer As Byte() = Nothing

            ' Whole Data array in one command; only the returned status is used.
            Command = Me.CommandBuilder.BuildWriteDesc(Address, Data)

            If ExchangeReport(Command, Answer) Then
                Dim bullshit As Byte() = Nothing
                Return Me.CommandBuilder.ParseDeviceAnswer(Answer, bullshit)
            Else
                Return HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , )
            Return HIDCommand.ErrorCode.HID_PC_EXCEPTION
        End Try
    End Function


    ' SDI
    Public Function ReadSDI(ByVal Address As ULong, ByVal Len As Byte, ByRef Data As Byte()) As HIDCommand.ErrorCode
        Try
            Dim Command As Byte()
            Dim Answer As Byte() = Nothing

            ' SDI reads share the Address/Len pattern and pass the payload straight back through
            ' Data.
            Command = Me.CommandBuilder.BuildReadSDI(Address, Len)

            If ExchangeReport(Command, Answer) Then
                Return Me.CommandBuilder.ParseDeviceAnswer(Answer, Data)
            Else
                Return HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , )
            Return HIDCommand.ErrorCode.HID_PC_EXCEPTION
        End Try
    End Function

    Public Function WriteSDI(ByVal Address As ULong, ByVal Data As Byte()) As HIDCommand.ErrorCode
        Try
            Dim Command As Byte()
            Dim Answer As Byte() = Nothing

            ' SDI write; as with the other writes, the reply payload is discarded and only the
            ' status matters.
            Command = Me.CommandBuilder.BuildWriteSDI(Address, Data)

            If ExchangeReport(Command, Answer) Then
                Dim bullshit As Byte() = Nothing
                Return Me.CommandBuilder.ParseDeviceAnswer(Answer, bullshit)
            Else
                Return HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , )
            Return HIDCommand.ErrorCode.HID_PC_EXCEPTION
        End Try
    End Function

    'Get Line Rate And estimate frame rate
    Public Function GetLineRate(ByRef LineRate As Double) As Boolean
        ' Reads a 16-bit line-rate count from two FPGA status registers with control byte 3, low
        ' byte first.
        Dim tmp As Byte
        Try
            Dim err As HIDCommand.ErrorCode
            ' If this first read fails, LineRate is returned unchanged rather than zeroed.
            err = GetFPGARegister(3, HIDCommand.FPGAStatRegister.LineRatesLSB, tmp)
            If (err = HIDCommand.ErrorCode.HID_ACK) Then
                LineRate = tmp
            Else
                Return False
            End If
            err = GetFPGARegister(3, HIDCommand.FPGAStatRegister.LineRatesMSB, tmp)
            If (err = HIDCommand.ErrorCode.HID_ACK) Then
                ' The byte is widened to UShort before shifting. A Byte shifted by 8 keeps its
                ' value, because Visual Basic masks a Byte shift count to 0 to 7, so the high byte
                ' would be added without weight. Example: LSB 0x34 and MSB 0x12 give 0x1234 =
                ' 4660.
                LineRate = LineRate + (CUShort(tmp) << 8)
            Else
                LineRate = 0
                Return False
            End If

            Return True
        Catch ex As Exception
            LineRate = 0
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds a 24-bit line rate from three FX3 registers, most significant byte first. If a read
    ''' fails, LineRate keeps the partial sum built so far.
    ''' </summary>
    Public Function GetLineRatePreciseFX3(ByRef LineRate As Double) As Boolean
        Dim tmp As Byte
        Try
            Dim err As HIDCommand.ErrorCode
            err = GetFX3Register(HIDCommand.FX3Register.REG_LINE_RATE_MSB, tmp)
            If (err = HIDCommand.ErrorCode.HID_ACK) Then
                ' Example: bytes 0x01, 0x02, 0x03 give 65536 + 512 + 3 = 66051.
                LineRate = tmp * 256 * 256
            Else
                Return False
            End If
            err = GetFX3Register(HIDCommand.FX3Register.REG_LINE_RATE, tmp)
            If (err = HIDCommand.ErrorCode.HID_ACK) Then
                LineRate = LineRate + tmp * 256
            Else
                Return False
            End If
            err = GetFX3Register(HIDCommand.FX3Register.REG_LINE_RATE_LSB, tmp)
            If (err = HIDCommand.ErrorCode.HID_ACK) Then
                LineRate = LineRate + tmp
            Else
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Produces a fixed-point line rate with 8 fraction bits: the 16-bit integer part is shifted up
    ''' by 8 and the fraction register fills the low byte. GetFrameRateSPIPrecise depends on this
    ''' scaling.
    ''' </summary>
    Public Function GetLineRatePrecise(ByRef LineRate As Double) As Boolean
        Dim tmp As Byte
        Try
            Dim err As HIDCommand.ErrorCode
            err = GetFPGARegister(3, HIDCommand.FPGAStatRegister.LineRatesLSB, tmp)
            If (err = HIDCommand.ErrorCode.HID_ACK) Then
                LineRate = tmp
            Else
                Return False
            End If
            err = GetFPGARegister(3, HIDCommand.FPGAStatRegister.LineRatesMSB, tmp)
            If (err = HIDCommand.ErrorCode.HID_ACK) Then
                LineRate = LineRate + (CUShort(tmp) << 8)
            Else
                LineRate = 0
                Return False
            End If
            err = GetFPGARegister(3, HIDCommand.FPGAStatRegister.LineRatesFract, tmp)
            If (err = HIDCommand.ErrorCode.HID_ACK) Then
                ' Example: integer 0x1234 (4660) and fraction 0x80 give 4660 * 256 + 128 =
                ' 1193088, which is 4660.5 in units of 1/256.
                LineRate = CDbl(CULng(LineRate) << 8) + tmp
            Else
                LineRate = 0
                Return False
            End If

            Return True
        Catch ex As Exception
            LineRate = 0
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Assume Dividor = 10
    ''' </summary>
    Public Function GetFrameRateSPI(ByVal format As HIDCommand.VideoFormat, ByRef frameRate As UShort) As Boolean
        ' frameRate is cleared first, so a failed register read leaves 0.
        Try
            frameRate = 0
            Dim lineRate As UShort = 0
            Dim tmp As Double
            ' lineRate is a UShort passed to a ByRef Double. Visual Basic copies the value in and
            ' converts it back to UShort on return.
            If Not GetLineRate(lineRate) Then
                Return False
            End If

            ' Multiplying the count by 1e-8 gives seconds per line if one count is 10 ns, so the
            ' inverse is lines per second. Example: 1000 gives 100000 lines/s, and with TotalLine
            ' 1125, 88.9 rounds to 89.
            tmp = 1 / (lineRate * 0.00000001)
            ' A zero lineRate or zero TotalLine yields an infinite Double. CUShort then throws
            ' OverflowException, which the Catch turns into False.
            frameRate = CUShort(tmp / format.TotalLine)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Double-precision variant of GetFrameRateSPI. It rejects zero inputs explicitly instead of
    ''' relying on an overflow exception.
    ''' </summary>
    Public Function GetFrameRateSPI2(ByVal format As HIDCommand.VideoFormat, ByRef frameRate As Double) As Boolean
        Try
            frameRate = 0
            Dim lineRate As UShort = 0
            Dim tmp As Double
            If Not GetLineRate(lineRate) Then
                Return False
            End If

            If Not (lineRate > 0) Then
                ' -1 together with False marks an unusable (zero) measurement, while 0 is left
                ' when a register read fails.
                frameRate = -1
                Return False
            End If
            ' Example: lineRate 1000 gives 100000 lines/s, so TotalLine 1125 yields 88.888...
            ' frames/s with no rounding.
            tmp = 1 / (lineRate * 0.00000001)
            ' A non-positive frame height cannot give a meaningful rate, so it gets the same -1
            ' marker as a zero line rate.
            If Not format.TotalLine > 0 Then
                frameRate = -1
                Return False
            End If
            frameRate = tmp / format.TotalLine
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads a 16-bit frame rate from two FX3 registers, high byte first. An LSB read failure
    ''' returns False with frameRate holding only the high-byte part.
    ''' </summary>
    Public Function GetFrameRateFX3Register(ByRef frameRate As Double) As Boolean
        Dim tmp As Byte
        Try
            frameRate = 0
            Dim err As HIDCommand.ErrorCode
            err = GetFX3Register(HIDCommand.FX3Register.REG_FRAME_RATE_MSB, tmp)
            If err <> HIDCommand.ErrorCode.HID_ACK Then Return False
            ' Widening to UShort before the shift keeps the byte's weight. Example: MSB 0x00 and
            ' LSB 0x3C give 60.
            frameRate = (CUShort(tmp) << 8)
            err = GetFX3Register(HIDCommand.FX3Register.REG_FRAME_RATE_LSB, tmp)
            If err <> HIDCommand.ErrorCode.HID_ACK Then Return False
            frameRate = frameRate + tmp
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same 16-bit assembly as GetFrameRateFX3Register, but from the second register pair. Partial
    ''' values on failure follow the same rule.
    ''' </summary>
    Public Function GetFrameRateFX3Register2(ByRef frameRate As Double) As Boolean
        Dim tmp As Byte
        Try
            frameRate = 0
            Dim err As HIDCommand.ErrorCode
            err = GetFX3Register(HIDCommand.FX3Register.REG_FRAME_RATE_MSB_2, tmp)
            If err <> HIDCommand.ErrorCode.HID_ACK Then Return False
            frameRate = (CUShort(tmp) << 8)
            err = GetFX3Register(HIDCommand.FX3Register.REG_FRAME_RATE_LSB_2, tmp)
            If err <> HIDCommand.ErrorCode.HID_ACK Then Return False
            frameRate = frameRate + tmp
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function GetFrameRateSPIPrecise(ByVal format As HIDCommand.VideoFormat, ByRef frameRate As Double) As Boolean
        Try
            frameRate = 0
            Dim lineRate As Double = 0
            ' lineRate is a fixed-point count with 8 fraction bits, so it stays a Double here
            ' instead of being narrowed as in GetFrameRateSPI.
            If Not GetLineRatePrecise(lineRate) Then
                Return False
            End If

            ' Anything below one fixed-point unit, including zero, is rejected with -1 before the
            ' division, as is a zero TotalLine.
            If Not ((lineRate >= 1) And (lineRate <> 0)) Or format.TotalLine = 0 Then
                frameRate = -1
                Return False
            End If

            Dim tmp As Double
            ' The 256 numerator cancels the fixed-point scale. Example: 256000 (1000.0 counts)
            ' gives 256 / 0.00256 = 100000 lines/s, the same as the plain 1000-count case.
            tmp = 256 / (lineRate * 0.00000001)
            ' This test also rejects TotalLine values not above zero; the earlier check only
            ' caught exactly zero.
            If Not format.TotalLine > 0 Then
                frameRate = -1
                Return False
            End If

            ' Example: 100000 lines/s with TotalLine 1125 gives about 88.89 frames/s.
            frameRate = tmp / format.TotalLine
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
