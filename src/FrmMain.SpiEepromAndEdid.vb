' Drives the board's SPI flash, its EDID area and Cypress FX3 firmware loading from the main form.
' The file-to-flash routines open a binary file and split it into small chunks. Each chunk goes to
' WriteSPIEEPROM at a rising address, retrying while the device answers busy and giving up with a
' message on any other non-ACK code. The dump, erase and UART-send routines use the same retry
' pattern around ReadSPIEEPROM, EraseSPISector and WriteUart. The EDID button handlers lock the
' form, run one SPI-location routine on the EDID location and restore the form in a Finally block,
' while the FX3 handlers load a boot programmer into RAM, poll the USB list until it re-enumerates
' and then hand the device to the SPI image download.
Imports VBLibraries
Imports System.IO
Imports CyUSB
Partial Friend Class FrmMain
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Program SPI EEPROM"

    ''' <summary>
    ''' Writes a file into one SPI location described by the device, starting at its
    ''' FirstAddressActive and refusing files larger than its Size. Returns True only when every
    ''' chunk was acknowledged. Return 0 converts to False, and the outer catch falls off the end,
    ''' which also yields False.
    ''' </summary>
    Public Function SPILocationProgramFromFile(ByVal SPILocation As HIDCommand.SPIEPROMLocation, ByRef ProgressBar As ProgressBar, ByVal Filename As String) As Boolean

        Try

            ' The bar is reset and messages pumped so it repaints before the checks below, which
            ' may return early.
            ProgressBar.Value = 0
            Application.DoEvents()

            '----------------------------------------------------------------------------------------------------------------------
            'Have we received an error descriptor?
            '----------------------------------------------------------------------------------------------------------------------
            If SPILocation Is Nothing Then

                ' Nothing has been opened yet, so returning here needs no cleanup.
                MsgBox("Unable to get SPI description from FX3")
                Return 0

            End If

            '----------------------------------------------------------------------------------------------------------------------
            'Does the file exist?
            '----------------------------------------------------------------------------------------------------------------------
            If Not My.Computer.FileSystem.FileExists(Filename) Then

                MsgBox("Selected file does not exist!")
                Return 0

            End If

            '----------------------------------------------------------------------------------------------------------------------
            'Compute how many addresses we have to program
            '----------------------------------------------------------------------------------------------------------------------
            Dim FileInfo As New System.IO.FileInfo(Filename)
            ' FileLength drives the size check, the FPGA length header and the percentage shown on
            ' the bar.
            Dim FileLength As Long = FileInfo.Length

            '----------------------------------------------------------------------------------------------------------------------
            'Open the file for read access
            '----------------------------------------------------------------------------------------------------------------------
            Dim Reader As New BinaryReader(File.Open(Filename, FileMode.Open), System.Text.Encoding.Default)

            '----------------------------------------------------------------------------------------------------------------------
            'Programming in progress...
            '----------------------------------------------------------------------------------------------------------------------
            Dim ErrCode As HIDCommand.ErrorCode
            ' Chunk is 56 bytes long; each Read below asks for MAXIMUM_SPI_WRITE_SIZE bytes into
            ' it, so that count must not exceed 56.
            Dim Chunk(55) As Byte
            ' Checksum is used only for the FPGA header byte.
            Dim Checksum As UInt64 = 0

            '----------------------------------------------------------------------------------------------------------------------
            'Image size too big to fit in SPI EEPROM?
            '----------------------------------------------------------------------------------------------------------------------
            If FileLength > SPILocation.Size Then

                ' The reader is already open here, so it is closed by hand; the Finally further
                ' down covers only the inner Try.
                MsgBox("The image file is too big to fit in SPI EEPROM!")
                Reader.Close()
                Return 0

            End If

            ' CurrentAddress is the flash address of the next write, while Address below counts
            ' file bytes sent; for FPGA locations they differ by the header step.
            Dim CurrentAddress As UInt64 = SPILocation.FirstAddressActive

            ' FPGA locations first get a header chunk: the file length as four little-endian
            ' bytes, then a checksum byte that makes all five bytes sum to zero modulo 256. For
            ' FileLength 0x12345 the bytes are 45 23 01 00, their sum is 105, and (256 - 105) mod
            ' 256 puts 151 in byte 4. The rest of the 56-byte chunk is still zero from its
            ' declaration.
            If SPILocation.Dextination = HIDCommand.SPILocationDesc.FPGA Then

                Chunk(0) = CByte(FileLength And &HFF)
                Chunk(1) = CByte((FileLength And &HFF00) >> 8)
                Chunk(2) = CByte((FileLength And &HFF0000) >> 16)
                Chunk(3) = CByte((FileLength And &HFF000000) >> 24)
                For i As Integer = 0 To 3
                    Checksum += Chunk(i)
                Next
                ' Reducing modulo 256 first keeps the subtraction within one byte; the second Mod
                ' turns a sum of 0 into checksum 0 rather than 256, which CByte could not hold.
                Checksum = Checksum Mod 256
                Checksum = (&H100 - Checksum) Mod 256
                Chunk(4) = CByte(Checksum)

                ' Seeding ErrCode with a non-ACK value forces at least one write attempt.
                ErrCode = HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
                ' A busy answer resends the same chunk at once, with no delay or retry limit; an
                ' ACK ends the loop through its condition.
                While ErrCode <> HIDCommand.ErrorCode.HID_ACK

                    ErrCode = WriteSPIEEPROM(CurrentAddress, Chunk)

                    If ErrCode = HIDCommand.ErrorCode.HID_ACK Then Continue While

                    ' Reaching the lines below means the code was neither ACK nor busy, so the
                    ' error is shown and the function ends with False.
                    If ErrCode = HIDCommand.ErrorCode.HID_BUSY Then Continue While

                    MessageBoxHIDErrorCode(ErrCode, FrmMain.RequestType.Unspecified)
                    Reader.Close()
                    Return 0

                End While
                ' The payload starts 256 bytes after the header address, so the header takes its
                ' own 256-byte step although the header chunk is 56 bytes long.
                CurrentAddress += 256
            End If
            ' This inner Try owns the reader: its Finally closes the file on every exit, including
            ' the early returns from the write loop.
            Try

                ' Address counts file bytes already written; it feeds the progress bar and the
                ' Size limit in the loop condition.
                Dim Address As UInt64 = 0
                Do

                    ' Pumping messages and sleeping 1 ms each pass keeps the form responsive
                    ' during a long run.
                    Application.DoEvents()
                    'Sleep a little...
                    System.Threading.Thread.Sleep(1)

                    '------------------------------------------------------------------------------------------------------------------
                    'Read a chunk from the file
                    '------------------------------------------------------------------------------------------------------------------
                    Dim ByteRead As Integer = 0
                    ' Read returns the number of bytes actually copied, which is short near the
                    ' end of the file and 0 at its end.
                    ByteRead = Reader.Read(Chunk, 0, HIDCommand.MAXIMUM_SPI_WRITE_SIZE)

                    '------------------------------------------------------------------------------------------------------------------
                    'Close to the end of the file, it is possible that the 56 bytes Chunk is not full
                    '------------------------------------------------------------------------------------------------------------------
                    If ByteRead > 0 AndAlso (Not Chunk Is Nothing AndAlso Chunk.Length > 0) Then

                        '--------------------------------------------------------------------------------------------------------------
                        'Never send a chunk that's not full!
                        '--------------------------------------------------------------------------------------------------------------
                        If ByteRead <> Chunk.Length Then

                            ' Shrinking the array makes the last write carry only real file bytes,
                            ' not stale data from the previous chunk. For a 130-byte file and
                            ' 56-byte reads the passes read 56, 56 and 18, and only the third
                            ' shrinks Chunk to 18 bytes.
                            ReDim Preserve Chunk(ByteRead - 1)

                        End If

                        '--------------------------------------------------------------------------------------------------------------
                        'Program the current address
                        '--------------------------------------------------------------------------------------------------------------
                        ErrCode = HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID

                        ' Same retry rule as the header write: busy resends this chunk
                        ' immediately, and any code other than ACK or busy stops programming.
                        While ErrCode <> HIDCommand.ErrorCode.HID_ACK

                            ErrCode = WriteSPIEEPROM(CurrentAddress, Chunk)

                            If ErrCode = HIDCommand.ErrorCode.HID_ACK Then Continue While

                            If ErrCode = HIDCommand.ErrorCode.HID_BUSY Then Continue While

                            MessageBoxHIDErrorCode(ErrCode, FrmMain.RequestType.Unspecified)
                            ' Returning here still runs the Finally below, so the file is closed.
                            Return 0

                        End While
                        ' Both counters advance by the bytes actually sent, so the next chunk
                        ' lands directly after this one.
                        CurrentAddress += ByteRead

                        Address += ByteRead

                    End If

                    ' The / operator yields a Double and CInt rounds it: after 56 of 130 bytes,
                    ' 5600 / 130 is about 43.08, shown as 43.
                    ProgressBar.Value = CInt((Address * 100) / FileLength)
                    Application.DoEvents()

                Loop While ((Reader.PeekChar <> -1) AndAlso (Address < SPILocation.Size))

                ' The loop above stops when PeekChar reports the end of the stream (-1) or when
                ' Address reaches the location's Size, whichever comes first.
                ProgressBar.Value = 100
                Application.DoEvents()
            Catch ex As Exception

                MsgBox(ex.ToString)
                Return 0

            Finally

                'Close the file
                Reader.Close()

            End Try

            ' Reaching here means every chunk was acknowledged and the Finally has closed the
            ' file; 1 converts to True.
            Return 1

        Catch ex As Exception

            ' Exceptions outside the inner Try, such as a failure opening the file, are reported
            ' here and the function returns its default False.
            MsgBox(ex.ToString)

        End Try

    End Function

    'Used to send the U-Boot script to write and run the bitstream file in the TD-228-SCG
    Public Function SendFileByUart(ByRef ProgressBar As ProgressBar, ByVal Filename As String, Optional ByVal remoteFileName As String = Nothing) As Boolean

        ' The initial 51-byte array is replaced wholesale by the encoded command string before
        ' anything is sent.
        Dim Cmd() As Byte = New Byte(50) {}
        Dim ByteWritten As Integer = 0
        ' The board receives a dd command telling it how many bytes to copy, then the raw file
        ' content in chunks. Returns True once every chunk is acknowledged; errors show a message
        ' and return False.
        Try

            ProgressBar.Value = 0
            Application.DoEvents()

            '----------------------------------------------------------------------------------------------------------------------
            'Does the file exist?
            '----------------------------------------------------------------------------------------------------------------------
            If Not My.Computer.FileSystem.FileExists(Filename) Then

                MsgBox("Selected file does not exist!")
                Return 0

            End If


            ' Cmdstr becomes, for example, "dd count=1000 bs=1 of=boot.scr " plus a carriage
            ' return. With bs=1, dd copies exactly count bytes of its input, so count must equal
            ' the number of file bytes that follow.
            Dim Cmdstr As String
            '----------------------------------------------------------------------------------------------------------------------
            'Compute how many addresses we have to program
            '----------------------------------------------------------------------------------------------------------------------
            Dim FileInfo As New System.IO.FileInfo(Filename)
            ' FileLength is both the dd count sent to the board and the divisor for progress.
            Dim FileLength As Long = FileInfo.Length

            '----------------------------------------------------------------------------------------------------------------------
            'Open the file for read access
            '----------------------------------------------------------------------------------------------------------------------
            Dim Reader As New BinaryReader(File.Open(Filename, FileMode.Open, FileAccess.Read), System.Text.Encoding.Default)

            '----------------------------------------------------------------------------------------------------------------------
            'Programming in progress...
            '----------------------------------------------------------------------------------------------------------------------
            Dim ErrCode As HIDCommand.ErrorCode
            ' The 50-byte Chunk bounds each UART write; the Read below asks for
            ' MAXIMUM_UART_WRITE_SIZE bytes, which must not exceed 50.
            Dim Chunk() As Byte = New Byte(49) {}
            Dim Checksum As UInt64 = 0

            ' Splitting on backslashes leaves the bare file name as the last element, for example
            ' "boot.scr" from "img\boot.scr".
            Dim FilenameArray As String() = Filename.Split("\")

            Try

                Dim Address As UInt64 = 0
                ' A given remoteFileName goes into the command verbatim; otherwise the local file
                ' name is reused on the board.
                If remoteFileName IsNot Nothing Then
                    'If FPGA, let user define where to save the bitstream in the file system.
                    Cmdstr = String.Format("dd count={0} bs=1 of={1} {2}", FileLength, remoteFileName, vbCr)
                Else
                    'Extracting the file name from the file path, so it can be used to write the file in the board.
                    Cmdstr = String.Format("dd count={0} bs=1 of={1} {2}", FileLength, FilenameArray(FilenameArray.Length - 1), vbCr)
                End If
                ' UTF-8 encoding; for plain ASCII names each character becomes one byte.
                Cmd = System.Text.Encoding.UTF8.GetBytes(Cmdstr)

                ' The command goes out in a single attempt with no busy retry, unlike the data
                ' chunks: any answer other than ACK, busy included, aborts before a single file
                ' byte is sent.
                ErrCode = WriteUart(0, Cmd)
                If ErrCode <> HIDCommand.ErrorCode.HID_ACK Then
                    MessageBoxHIDErrorCode(ErrCode, FrmMain.RequestType.Unspecified)
                    Return 0
                End If


                Do

                    ' Unlike the SPI loops there is no Sleep here; only DoEvents keeps the form
                    ' responsive between chunks.
                    Application.DoEvents()


                    '------------------------------------------------------------------------------------------------------------------
                    'Read a chunk from the file
                    '------------------------------------------------------------------------------------------------------------------
                    Dim ByteRead As Integer = 0
                    ' Read returns the bytes actually copied, short only at the file's tail.
                    ByteRead = Reader.Read(Chunk, 0, HIDCommand.MAXIMUM_UART_WRITE_SIZE)

                    '------------------------------------------------------------------------------------------------------------------
                    'Close to the end of the file, it is possible that the 50 bytes Chunk is not full
                    '------------------------------------------------------------------------------------------------------------------
                    If ByteRead > 0 AndAlso (Not Chunk Is Nothing AndAlso Chunk.Length > 0) Then

                        '--------------------------------------------------------------------------------------------------------------
                        'Never send a chunk that's not full!
                        '--------------------------------------------------------------------------------------------------------------
                        If ByteRead <> Chunk.Length Then

                            ' For a 120-byte file and 50-byte reads the passes read 50, 50 and 20;
                            ' the last shrinks Chunk to 20 bytes so exactly FileLength bytes
                            ' follow the command.
                            ReDim Preserve Chunk(ByteRead - 1)

                        End If

                        '--------------------------------------------------------------------------------------------------------------
                        'Program the current address
                        '--------------------------------------------------------------------------------------------------------------
                        ErrCode = HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID

                        ' Busy resends the same chunk immediately, so chunks reach WriteUart in
                        ' file order with none skipped.
                        While ErrCode <> HIDCommand.ErrorCode.HID_ACK

                            ErrCode = WriteUart(0, Chunk)

                            If ErrCode = HIDCommand.ErrorCode.HID_ACK Then Continue While

                            If ErrCode = HIDCommand.ErrorCode.HID_BUSY Then Continue While

                            MessageBoxHIDErrorCode(ErrCode, FrmMain.RequestType.Unspecified)
                            Return 0

                        End While

                        ' Only Address advances; UART writes carry no target address, so it serves
                        ' the progress bar alone.
                        Address += ByteRead

                    End If

                    ' After 50 of 120 bytes, 5000 / 120 is about 41.67, which CInt rounds to 42.
                    ProgressBar.Value = CInt((Address * 100) / FileLength)
                    Application.DoEvents()

                Loop While Not Reader.PeekChar = -1

                ' The loop above ends when PeekChar finds the end of the stream; unlike the SPI
                ' routines there is no size limit.
                ProgressBar.Value = 100
                Application.DoEvents()
            Catch ex As Exception

                MsgBox(ex.ToString)
                Return 0

            Finally

                'Close the file
                Reader.Close()

            End Try

            ' 1 converts to True; the Finally has already closed the reader.
            Return 1
        Catch ex As Exception
            ' Failures before the inner Try, such as opening the file, end here and the function
            ' returns False.
            MsgBox(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Dumps the whole SPI flash into a file, reading from address 0 in chunks of at most
    ''' MAXIMUM_SPI_READ_SIZE bytes until the chip size chosen from the product ID has been copied.
    ''' </summary>
    Public Function SaveSPIEEPROMToFile(ByRef ProgressBar As ProgressBar, ByVal Filename As String) As Boolean

        Try


            ProgressBar.Value = 0
            Application.DoEvents()

            '----------------------------------------------------------------------------------------------------------------------
            'Create the file for write access
            '----------------------------------------------------------------------------------------------------------------------
            Dim Writer As New BinaryWriter(System.IO.File.Open(Filename, FileMode.Create), System.Text.Encoding.Default)
            ' The output file has just been created or truncated, before any read, so an aborted
            ' dump leaves a partial file. Chunk is the 59-byte receive buffer; only its first
            ' Bytecount bytes are written out, so the read size must not exceed 59.
            Dim Chunk(58) As Byte
            Dim size As Long
            ' Product IDs 13, 14, 15 and 20 select 2 MiB (&H200000 = 2,097,152 bytes); every other
            ' product is read as 1 MiB (&H100000 = 1,048,576 bytes).
            If (MyHid.DeviceAttributes.ProductID = 13) Or _
               (MyHid.DeviceAttributes.ProductID = 14) Or _
               (MyHid.DeviceAttributes.ProductID = 15) Or _
               (MyHid.DeviceAttributes.ProductID = 20) Then
                size = &H200000 '2 Mbyte (SST25VF016B)
            Else
                size = &H100000  'XC6SLX75 58,778,912 bits (SPI EEPROM M25P40)
            End If
            ' This inner Try owns the writer: its Finally closes the file on every exit, including
            ' the Return statements inside the loop.
            Try

                ' Address is the flash read address and TotalRead the bytes copied; both start at
                ' 0 and rise together.
                Dim Address As UInt64 = 0
                Dim TotalRead As UInt64 = 0
                Do

                    Application.DoEvents()

                    'Sleep a little...
                    System.Threading.Thread.Sleep(1)

                    ' The last pass is clipped so the dump never reads past size. If the read size
                    ' were 59, a 1,048,576-byte chip would take 17,772 full reads reaching
                    ' 1,048,548 bytes, and the final pass would request the remaining 28.
                    Dim Bytecount As Integer = HIDCommand.MAXIMUM_SPI_READ_SIZE
                    If (TotalRead + Bytecount > size) Then
                        Bytecount = size - TotalRead
                    End If
                    ' The Else branch sets the bar to 100 and returns True without reading; the
                    ' Finally still closes the file.
                    If Bytecount > 0 Then

                        Dim ErrCode As HIDCommand.ErrorCode = HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
                        ' Busy re-issues the identical read immediately, ACK continues, and any
                        ' other code ends with False, leaving in the file whatever was written so
                        ' far.
                        While ErrCode <> HIDCommand.ErrorCode.HID_ACK

                            ErrCode = ReadSPIEEPROM(Address, Bytecount, Chunk)

                            If ErrCode = HIDCommand.ErrorCode.HID_ACK Then Continue While
                            If ErrCode = HIDCommand.ErrorCode.HID_BUSY Then Continue While

                            MessageBoxHIDErrorCode(ErrCode, FrmMain.RequestType.Unspecified)
                            Return 0

                        End While

                        '------------------------------------------------------------------------------------------------------------------
                        'Write the chunk in the file for write access
                        '------------------------------------------------------------------------------------------------------------------
                        Writer.Write(Chunk, 0, Bytecount)
                        ' Advancing both counters by Bytecount keeps the next read contiguous with
                        ' this one.
                        Address += Bytecount
                        TotalRead += Bytecount
                    Else
                        ProgressBar.Value = 100
                        Return 1
                    End If
                    ' On a 2 MiB chip, 1,048,576 bytes read shows 50.
                    ProgressBar.Value = CInt((TotalRead * 100) / size)
                    Application.DoEvents()

                Loop While TotalRead < size

                ' Reached once TotalRead equals size.
                ProgressBar.Value = 100
                Application.DoEvents()

            Catch ex As Exception

                MsgBox(ex.ToString)
                Return 0

            Finally

                'Close the file
                Writer.Close()

            End Try

            ' 1 converts to True after the Finally has closed the file.
            Return 1

        Catch ex As Exception

            ' Failures creating the file end here and the function returns False.
            MsgBox(ex.ToString)

        End Try

    End Function

    'Erases the entire EEPROM SST25VF016B (2 Mbytes)
    'base 10 256 sectors of 8 Kbytes 24 Bit addresses
    'base 16 16 sectors of 128 Kbytes 24 Bit addresses
    Public Function EraseSPIEEPROMSectorBySector(ByRef ProgressBar As ProgressBar) As Boolean

        ' Erases sectors 0 through 15 one at a time, retrying each while the device answers busy
        ' and pausing with Wait(3000) after each accepted command, so a full run includes sixteen
        ' such pauses.
        Try

            ProgressBar.Value = 0
            Application.DoEvents()

            '----------------------------------------------------------------------------------------------------------------------
            'Erasing can be very long (in the order of minutes)
            '----------------------------------------------------------------------------------------------------------------------
            Dim TotalSectorCount As Integer = 16
            Dim SectorCount As Integer = 0

            ' The Byte loop variable takes 0 to 15, sixteen passes, matching TotalSectorCount.
            For Sector As Byte = &H0 To &HF

                ' Starting at HID_BUSY only gets the loop going; the first real code comes from
                ' EraseSPISector.
                Dim ErrCode As HIDCommand.ErrorCode = HIDCommand.ErrorCode.HID_BUSY
                While ErrCode <> HIDCommand.ErrorCode.HID_ACK

                    ErrCode = EraseSPISector(Sector)

                    If ErrCode = HIDCommand.ErrorCode.HID_ACK Then Continue While

                    If ErrCode = HIDCommand.ErrorCode.HID_BUSY Then Continue While

                    ' Any code other than ACK or busy stops the run, leaving earlier sectors
                    ' erased and later ones untouched.
                    MessageBoxHIDErrorCode(ErrCode, FrmMain.RequestType.Unspecified)
                    Return 0

                End While

                ' The pause comes after the ACK and before the next sector's command; busy answers
                ' to that command are still absorbed by its retry loop.
                Utils.BaseUtility.Time.Wait(3000)
                SectorCount += 1
                ' After the third sector, 300 / 16 = 18.75, which CInt rounds to 19; the sixteenth
                ' gives exactly 100.
                ProgressBar.Value = CInt((SectorCount * 100) / TotalSectorCount)
                Application.DoEvents()

            Next Sector

            ProgressBar.Value = 100
            Application.DoEvents()
            ' 1 converts to True once all sixteen sectors answered ACK.
            Return 1

        Catch ex As Exception

            ' Exceptions are reported and the function returns its default False.
            MsgBox(ex.ToString)

        End Try

    End Function

    'Erases all SPI except EDID
    Public Function EraseSPIErase(ByVal SPIBase As Byte, ByVal NumberOfSectors As UInt32) As Boolean

        ' Sends one erase command for each of NumberOfSectors sectors from SPIBase on. It retries
        ' while the device is busy and waits 3 seconds after each command. There is no progress
        ' bar.
        Try

            '----------------------------------------------------------------------------------------------------------------------
            'Erasing can be very long (in the order of minutes)
            '----------------------------------------------------------------------------------------------------------------------
            Dim Sector As Byte = SPIBase
            ' Sector is a separate Byte counter starting at SPIBase, so SPIBase 2 with
            ' NumberOfSectors 3 erases sectors 2, 3 and 4 in that order.
            For SectorCount As UInt32 = 0 To NumberOfSectors - 1

                ' The HID_BUSY seed only makes the loop issue its first erase.
                Dim ErrCode As HIDCommand.ErrorCode = HIDCommand.ErrorCode.HID_BUSY
                While ErrCode <> HIDCommand.ErrorCode.HID_ACK

                    ErrCode = EraseSPISector(Sector)

                    If ErrCode = HIDCommand.ErrorCode.HID_ACK Then Continue While

                    If ErrCode = HIDCommand.ErrorCode.HID_BUSY Then Continue While

                    ' Stopping here leaves the sectors before this one erased and the rest
                    ' untouched.
                    MessageBoxHIDErrorCode(ErrCode, FrmMain.RequestType.Unspecified)
                    Return 0

                End While

                Utils.BaseUtility.Time.Wait(3000)
                Sector += 1

            Next SectorCount
            ' True only after every sector in the range answered ACK.
            Return 1

        Catch ex As Exception

            ' Exceptions are shown and the function returns its default False.
            MsgBox(ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Writes a file to the SPI flash from address 0 with the same chunking and busy-retry loop as
    ''' SPILocationProgramFromFile, but with a fixed 1 MiB (&amp;H100000) limit and no length
    ''' header.
    ''' </summary>
    Public Function ProgramSPIEEPROMFromFile(ByRef ProgressBar As ProgressBar, ByVal Filename As String) As Boolean

        Try

            ProgressBar.Value = 0
            Application.DoEvents()

            '----------------------------------------------------------------------------------------------------------------------
            'Does the file exist?
            '----------------------------------------------------------------------------------------------------------------------
            If Not My.Computer.FileSystem.FileExists(Filename) Then

                MsgBox("Selected file does not exist!")
                Return 0

            End If

            '----------------------------------------------------------------------------------------------------------------------
            'Compute how many addresses we have to program
            '----------------------------------------------------------------------------------------------------------------------
            Dim FileInfo As New System.IO.FileInfo(Filename)
            ' FileLength is checked against the 1 MiB limit and divides the progress.
            Dim FileLength As Long = FileInfo.Length

            '----------------------------------------------------------------------------------------------------------------------
            'Open the file for read access
            '----------------------------------------------------------------------------------------------------------------------
            Dim Reader As New BinaryReader(File.Open(Filename, FileMode.Open), System.Text.Encoding.Default)

            '----------------------------------------------------------------------------------------------------------------------
            'Programming in progress...
            '----------------------------------------------------------------------------------------------------------------------
            Dim ErrCode As HIDCommand.ErrorCode
            ' 56-byte buffer; the read count below must not exceed it.
            Dim Chunk(55) As Byte
            Dim Address As UInt64 = 0

            '----------------------------------------------------------------------------------------------------------------------
            'Image size too big to fit in SPI EEPROM?
            '----------------------------------------------------------------------------------------------------------------------
            If FileLength > &H100000 Then

                MsgBox("The image file is too big to fit in SPI EEPROM!")
                ' The reader is open already, so it is closed here; the Finally below covers only
                ' the inner Try.
                Reader.Close()
                Return 0

            End If

            ' Programming always begins at flash address 0.
            Address = &H0

            Try

                Dim TotalRead As UInt64 = 0
                Do

                    Application.DoEvents()

                    'Sleep a little...
                    System.Threading.Thread.Sleep(1)

                    '------------------------------------------------------------------------------------------------------------------
                    'Read a chunk from the file
                    '------------------------------------------------------------------------------------------------------------------
                    Dim ByteRead As Integer = 0
                    ByteRead = Reader.Read(Chunk, 0, HIDCommand.MAXIMUM_SPI_WRITE_SIZE)

                    '------------------------------------------------------------------------------------------------------------------
                    'Close to the end of the file, it is possible that the 56 bytes Chunk is not full
                    '------------------------------------------------------------------------------------------------------------------
                    If ByteRead > 0 AndAlso (Not Chunk Is Nothing AndAlso Chunk.Length > 0) Then

                        '--------------------------------------------------------------------------------------------------------------
                        'Never send a chunk that's not full!
                        '--------------------------------------------------------------------------------------------------------------
                        If ByteRead <> Chunk.Length Then

                            ' Same end-of-file shrink as in SPILocationProgramFromFile, so the
                            ' last write carries only the remaining bytes.
                            ReDim Preserve Chunk(ByteRead - 1)

                        End If

                        '--------------------------------------------------------------------------------------------------------------
                        'Program the current address
                        '--------------------------------------------------------------------------------------------------------------
                        ErrCode = HIDCommand.ErrorCode.HID_NO_RESPONSE_OR_INVALID
                        ' Busy resends the chunk at once; any code other than ACK or busy ends
                        ' with False.
                        While ErrCode <> HIDCommand.ErrorCode.HID_ACK

                            ErrCode = WriteSPIEEPROM(Address, Chunk)

                            If ErrCode = HIDCommand.ErrorCode.HID_ACK Then Continue While

                            If ErrCode = HIDCommand.ErrorCode.HID_BUSY Then Continue While

                            MessageBoxHIDErrorCode(ErrCode, FrmMain.RequestType.Unspecified)
                            ' Returning here still runs the Finally, which closes the file.
                            Return 0

                        End While
                        ' Address and TotalRead advance together because the start address is 0.
                        Address += ByteRead

                        TotalRead += ByteRead

                    End If

                    ' After 560 of 1,120 bytes the bar shows 50.
                    ProgressBar.Value = CInt((TotalRead * 100) / FileLength)
                    Application.DoEvents()

                Loop While ((Reader.PeekChar <> -1) AndAlso (TotalRead < &H100000))

                ' The loop above stops at the end of the file or once 1,048,576 bytes have gone
                ' out; the earlier size check means the file end is normally reached first.
                ProgressBar.Value = 100
                Application.DoEvents()

            Catch ex As Exception

                MsgBox(ex.ToString)
                Return 0

            Finally

                'Close the file
                Reader.Close()

            End Try

            ' 1 converts to True.
            Return 1

        Catch ex As Exception

            ' Failures opening the file end here and the function returns False.
            MsgBox(ex.ToString)

        End Try

    End Function


#End Region


#Region "EEPROM Handlers"

    ''' <summary>
    ''' Programming the EDID area is erase then write: the file is written only if the erase returns
    ''' True. Controls and logging are switched off for the duration and restored in the Finally.
    ''' </summary>
    Private Sub btnProgramEDID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProgramEDID.Click

        EnableControl(False)
        pgsSPIEDIDUpdate.Value = 0
        pgsSPIEDIDUpdate.Visible = True
        ' EnableLog stays off during the operation and is turned back on in the Finally on every
        ' path.
        EnableLog = False

        Try

            Dim ofg As New OpenFileDialog()
            ofg.Title = "Select EDID file to program"
            ofg.Filter = "(*.bin)|*.bin"
            If ofg.ShowDialog() = DialogResult.OK Then

                lblEDIDProgress.Text = "Erasing..."
                ' GetDeviceSPILocation is called separately for the erase and for the write.
                If SPILocationErase(GetDeviceSPILocation(HIDCommand.SPILocationDesc.EDID), pgsSPIEDIDUpdate) Then

                    lblEDIDProgress.Text = "Programming..."
                    If SPILocationProgramFromFile(GetDeviceSPILocation(HIDCommand.SPILocationDesc.EDID), pgsSPIEDIDUpdate, ofg.FileName) Then

                        MsgBox("EDID Programmed!")

                    Else

                        ' Exit Sub inside the Try still runs the Finally, so the label, log flag,
                        ' bar and controls are restored; the programming routine has already shown
                        ' its own message.
                        Exit Sub

                    End If

                Else

                    Exit Sub

                End If

            Else

                Exit Sub

            End If

        Catch ex As Exception

            ' Unexpected exceptions are shown and the Finally still restores the form.
            MsgBox(ex.ToString)

        Finally

            lblEDIDProgress.Text = ""
            EnableLog = True
            pgsSPIEDIDUpdate.Visible = False
            ' Controls are re-enabled last, after the bar is hidden.
            EnableControl(True)

        End Try

    End Sub

    ''' <summary>
    ''' Compares the EDID location against a chosen file; only success is announced here, and
    ''' failures are left to SPILocationVerifyFromFile.
    ''' </summary>
    Private Sub btnVerifyEDID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVerifyEDID.Click

        EnableControl(False)
        pgsSPIEDIDUpdate.Value = 0
        pgsSPIEDIDUpdate.Visible = True
        EnableLog = False

        Try

            Dim ofg As New OpenFileDialog()
            ofg.Title = "Select FPGA bitstream file to verify"
            ofg.Filter = "(*.bin)|*.bin"

            If ofg.ShowDialog() = DialogResult.OK Then

                lblEDIDProgress.Text = "Checking..."
                If SPILocationVerifyFromFile(GetDeviceSPILocation(HIDCommand.SPILocationDesc.EDID), pgsSPIEDIDUpdate, ofg.FileName) Then

                    MsgBox("EDID Verified!")

                Else

                    Exit Sub

                End If

            Else

                Exit Sub

            End If

        Catch ex As Exception

            MsgBox(ex.ToString)

        Finally

            lblEDIDProgress.Text = ""
            EnableLog = True
            pgsSPIEDIDUpdate.Visible = False
            EnableControl(True)

        End Try

    End Sub

    ''' <summary>
    ''' Reads the EDID location into a new file with the same lock-and-restore pattern as the
    ''' programming handler.
    ''' </summary>
    Private Sub btnDumpEDID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDumpEDID.Click

        EnableControl(False)
        pgsSPIEDIDUpdate.Value = 0
        pgsSPIEDIDUpdate.Visible = True
        EnableLog = False

        Try

            Dim sfg As New SaveFileDialog()
            sfg.Title = "Save EDID to"
            sfg.Filter = "(*.bin)|*.bin"

            If sfg.ShowDialog() = DialogResult.OK Then

                lblEDIDProgress.Text = "Reading..."
                If SPILocationSaveAs(GetDeviceSPILocation(HIDCommand.SPILocationDesc.EDID), pgsSPIEDIDUpdate, sfg.FileName) Then

                    MsgBox("Edid Read!")

                Else

                    Exit Sub

                End If

            Else

                Exit Sub

            End If

        Catch ex As Exception

            MsgBox(ex.ToString)

        Finally

            lblEDIDProgress.Text = ""
            EnableLog = True
            pgsSPIEDIDUpdate.Visible = False
            EnableControl(True)

        End Try

    End Sub

    ''' <summary>
    ''' Erases only the EDID location, without asking for a file.
    ''' </summary>
    Private Sub btnEraseEDID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEraseEDID.Click

        EnableControl(False)
        pgsSPIEDIDUpdate.Value = 0
        pgsSPIEDIDUpdate.Visible = True
        EnableLog = False

        Try

            lblEDIDProgress.Text = "Erasing..."
            If SPILocationErase(GetDeviceSPILocation(HIDCommand.SPILocationDesc.EDID), pgsSPIEDIDUpdate) Then

                MsgBox("EDID Erased!")

            Else

                Exit Sub

            End If

        Catch ex As Exception

            MsgBox(ex.ToString)

        Finally

            lblEDIDProgress.Text = ""
            EnableLog = True
            pgsSPIEDIDUpdate.Visible = False
            EnableControl(True)

        End Try
    End Sub

#End Region

#Region "CyUSB EEPROM Handlers"


    ''' <summary>
    ''' Clears myDevice and rebuilds the tree from usbDevices, so any earlier selection has to be
    ''' made again after a refresh.
    ''' </summary>
    Private Sub RefreshCyUSBDeviceList()
        myDevice = Nothing
        TreeView1.Nodes.Clear()
        DescText.Text = ""

        ' Refill treeview with updated USB devices
        For Each aUsbDevice As USBDevice In usbDevices
            TreeView1.Nodes.Add(aUsbDevice.Tree)
        Next

        'Set button state 
        If (TreeView1.Nodes.Count > 0) Then
            ' True And Not x equals Not x: the buttons enable only when devices are listed and no
            ' FX3 programming run is in progress.
            btnProgramRAMImage.Enabled = True And Not CyDeviceProgrammingInProgress
            btnProgramSPIImage.Enabled = True And Not CyDeviceProgrammingInProgress
        Else
            btnProgramRAMImage.Enabled = False
            btnProgramSPIImage.Enabled = False
        End If
    End Sub


    Private Sub btnProgramRAMImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProgramRAMImage.Click
        Try
            ' The flag and disabled buttons block a second run while the RAM download works.
            CyDeviceProgrammingInProgress = True
            btnProgramRAMImage.Enabled = False
            btnProgramSPIImage.Enabled = False

            DowloadFx3FirmwareToRAM()

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ' The buttons are set True first and then RefreshCyUSBDeviceList recomputes them, so
            ' they end disabled when no device is listed.
            CyDeviceProgrammingInProgress = False
            btnProgramRAMImage.Enabled = True
            btnProgramSPIImage.Enabled = True

            RefreshCyUSBDeviceList()
        End Try
    End Sub

    ''' <summary>
    ''' file is passed straight through; the button click uses the empty default.
    ''' </summary>
    Private Sub ProgramSPIImage(Optional ByVal file As String = "")

        Try
            ' The flag stays True during the device polling inside DowloadFirmwareInSPIEEPROM, so
            ' the refreshes there keep both buttons disabled.
            CyDeviceProgrammingInProgress = True
            btnProgramRAMImage.Enabled = False
            btnProgramSPIImage.Enabled = False
            DowloadFirmwareInSPIEEPROM(file)

        Catch ex As Exception
            MsgBox(ex.ToString)

        Finally
            CyDeviceProgrammingInProgress = False
            btnProgramRAMImage.Enabled = True
            btnProgramSPIImage.Enabled = True
            RefreshCyUSBDeviceList()
        End Try
    End Sub

    Private Sub btnProgramSPIImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProgramSPIImage.Click

        ProgramSPIImage()

    End Sub

    ''' <summary>
    ''' Readies the selected FX3 for an SPI download: it must be running its bootloader, then a boot
    ''' programmer image is loaded into its RAM. True means that download succeeded; the device
    ''' still has to re-enumerate, which the caller waits for.
    ''' </summary>
    Private Function PrepareForFirmwareDownload() As Boolean

        myDevice = FxDevDeviceSelected()

        If myDevice Is Nothing Then Return False

        ' A selected device that is not a CyFX3Device makes this cast throw; ProgramSPIImage
        ' catches that and shows the exception.
        Dim fx3Dev As CyFX3Device = CType(myDevice, CyFX3Device)
        If fx3Dev.IsBootLoaderRunning = False Then
            MessageBox.Show("Please reset your device to download firmware", "Bootloader is not running")
            Return False
        End If


        lblBootProgress.Text = "Downloading Cypress Boot Programmer..."
        Application.DoEvents()
        Dim err As CyUSB.FX3_FWDWNLOAD_ERROR_CODE = FX3_FWDWNLOAD_ERROR_CODE.SUCCESS

        ' The image is looked for beside the executable first, then two directories above it; if
        ' neither exists the download is abandoned with a message.
        Dim fName As String = Path.Combine(Directory.GetParent(Application.ExecutablePath).FullName, "CyBootProgrammer.img")
        Dim fName1 As String = Path.Combine(Directory.GetParent(Application.ExecutablePath).FullName, "..\\..\\CyBootProgrammer.img")
        Dim fx3BootImage As String = Nothing

        If (File.Exists(fName)) Then
            fx3BootImage = fName
        ElseIf (File.Exists(fName1)) Then
            fx3BootImage = fName1
        Else
            MessageBox.Show("Can't find the file", "CyBootProgrammer.img")
            Return False
        End If

        ' The image is loaded into RAM only, and the result text is put on the label whatever it
        ' is.
        err = fx3Dev.DownloadFw(fx3BootImage, FX3_FWDWNLOAD_MEDIA_TYPE.RAM)
        lblBootProgress.Text = "Programming of Boot Programmer " + fx3Dev.GetFwErrorString(err)
        Application.DoEvents()

        ' Any result other than SUCCESS aborts here; its text is already on the label.
        If (err <> FX3_FWDWNLOAD_ERROR_CODE.SUCCESS) Then Return False

        lblBootProgress.Text = "Waiting for Cypress Boot Programmer device to enumerate...."
        Application.DoEvents()
        ' True here does not mean the new device is already visible.
        Return True

    End Function

    ''' <summary>
    ''' Once the boot programmer is loaded, polls the USB list for a device with product ID 18208
    ''' and hands it, with file, to DownloadUserImgInSPIEEPROM.
    ''' </summary>
    Private Sub DowloadFirmwareInSPIEEPROM(Optional ByVal file As String = "")

        Dim dev As CyFX3Device = Nothing
        ' Ten tries give ten waits but nine scans: the counter drops before each scan and the Sub
        ' exits as soon as it reaches 0, so the tenth pass never looks. With no match the Sub ends
        ' silently.
        Dim numOfTries As Integer = 10
        If Not PrepareForFirmwareDownload() Then Exit Sub

        While (True)
            ' Each pass waits, then rebuilds the list so newly enumerated devices appear in
            ' usbDevices.
            Utils.BaseUtility.Time.Wait(1000)
            RefreshCyUSBDeviceList()
            numOfTries -= 1
            If numOfTries = 0 Then
                Exit Sub
            End If
            For index As Integer = 0 To usbDevices.Count - 1
                ' Each listed device is cast to CyFX3Device and checked for product ID 18208.
                dev = CType(usbDevices(index), CyFX3Device)
                If (dev IsNot Nothing AndAlso dev.ProductID = 18208) Then
                    Exit For
                End If
                ' Resetting dev after a miss leaves it Nothing when the scan finds nothing, which
                ' keeps the While going.
                dev = Nothing
            Next
            If (dev IsNot Nothing) Then
                Exit While
            End If
        End While

        ' Reached only with a matching device, since the timeout path exits the Sub.
        DownloadUserImgInSPIEEPROM(dev, file)

    End Sub

#End Region

End Class
