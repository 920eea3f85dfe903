' Stand-in for the content the module's SPI flash (W25Q16) leaves the factory with: a small FX3 boot image at 0, an
' FPGA bitstream with its header in the FPGA region, a second bitstream in the FPGA2 region, the factory data block
' (serial number and MAC address) and the EDID of the HDMI inputs. Part of the simulated module of CaptureModule.vb.

Namespace ModuleStandIn

    Friend NotInheritable Class FactoryContent

        Private Sub New()
        End Sub

        Public Shared Sub Write(flash As Byte())
            For i As Integer = 0 To flash.Length - 1
                flash(i) = &HFF
            Next

            Dim image As Byte() = BuildFirmwareImage()
            Array.Copy(image, 0, flash, 0, image.Length)

            ' FPGA region: header (length little-endian, checksum byte) and the bitstream at +256.
            Dim bitstream As Byte() = BuildBitstream(&H8000, 1)
            Dim header As Byte() = BitConverter.GetBytes(bitstream.Length)
            Array.Copy(header, 0, flash, CaptureModule.FpgaRegion, 4)
            Dim sum As Integer = header(0) + header(1) + header(2) + header(3)
            flash(CaptureModule.FpgaRegion + 4) = CByte((256 - (sum Mod 256)) Mod 256)
            For i As Integer = 5 To 255
                flash(CaptureModule.FpgaRegion + i) = 0
            Next
            Array.Copy(bitstream, 0, flash, CaptureModule.FpgaRegion + 256, bitstream.Length)

            ' FPGA2 region: a bitstream without header.
            Dim bitstream2 As Byte() = BuildBitstream(&H8000, 2)
            Array.Copy(bitstream2, 0, flash, CaptureModule.Fpga2Region, bitstream2.Length)

            ' Factory data: "FAC" 1, serial number 00 00 12 34, MAC 70:B3:D5:0E:F0:01.
            Dim factory As Byte() = {&H46, &H41, &H43, 1, 0, 0, &H12, &H34, &H70, &HB3, &HD5, &HE, &HF0, &H1}
            Array.Copy(factory, 0, flash, CaptureModule.FactoryBlock, factory.Length)

            Dim edid As Byte() = BuildEdid()
            Array.Copy(edid, 0, flash, CaptureModule.EdidRegion, edid.Length)
        End Sub

        ' FX3 boot image: "CY", image control 0x1C (executable), type 0xB0, one section of data words, the end section
        ' (length 0, entry point) and the checksum of the data words.
        Private Shared Function BuildFirmwareImage() As Byte()
            Dim code As Byte() = Encoding.ASCII.GetBytes("FX3 module firmware 7.2 ")
            Dim stream As New MemoryStream
            Dim writer As New BinaryWriter(stream)
            writer.Write(New Byte() {&H43, &H59, &H1C, &HB0})
            writer.Write(CUInt(code.Length \ 4))
            writer.Write(&H40003000UI)
            writer.Write(code)
            writer.Write(0UI)
            writer.Write(&H40003000UI)
            Dim checksum As ULong = 0
            For i As Integer = 0 To code.Length - 4 Step 4
                checksum += BitConverter.ToUInt32(code, i)
            Next
            writer.Write(CUInt(checksum And &HFFFFFFFFUL))
            writer.Flush()
            Return stream.ToArray()
        End Function

        ' A bitstream-like block: sync word, then pseudo-random configuration data.
        Private Shared Function BuildBitstream(length As Integer, seed As Integer) As Byte()
            Dim data(length - 1) As Byte
            Dim sync As Byte() = {&HFF, &HFF, &HFF, &HFF, &HAA, &H99, &H55, &H66}
            Array.Copy(sync, data, sync.Length)
            Dim state As UInteger = CUInt(seed)
            For i As Integer = sync.Length To length - 1
                state = CUInt((CULng(state) * 1103515245UL + 12345UL) And &HFFFFFFFFUL)
                data(i) = CByte(state >> 24)
            Next
            Return data
        End Function

        ''' <summary>A valid 256-byte EDID: base block (1080p60 preferred, 720p60) and a CEA-861 extension.</summary>
        Public Shared Function BuildEdid() As Byte()
            Dim edid(255) As Byte
            Dim baseBlock As Byte() = {
                &H0, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &H0,
                &HC, &H30, &H1, &H0, &H1, &H0, &H0, &H0, &H1, &H1E, &H1, &H3,
                &H80, &H50, &H2D, &H78, &HA,
                &HD, &HC9, &HA0, &H57, &H47, &H98, &H27, &H12, &H48, &H4C,
                &H21, &H8, &H0,
                &H81, &HC0, &HD1, &HC0, &H81, &H80, &H1, &H1, &H1, &H1, &H1, &H1, &H1, &H1, &H1, &H1,
                &H2, &H3A, &H80, &H18, &H71, &H38, &H2D, &H40, &H58, &H2C, &H45, &H0, &H20, &HC2, &H31, &H0, &H0, &H1E,
                &H1, &H1D, &H0, &H72, &H51, &HD0, &H1E, &H20, &H6E, &H28, &H55, &H0, &H20, &HC2, &H31, &H0, &H0, &H1E,
                &H0, &H0, &H0, &HFD, &H0, &H17, &H3D, &HF, &H44, &HF, &H0, &HA, &H20, &H20, &H20, &H20, &H20, &H20,
                &H0, &H0, &H0, &HFC, &H0, &H55, &H53, &H42, &H33, &H20, &H43, &H41, &H50, &H54, &H55, &H52, &H45, &HA,
                &H1}
            Array.Copy(baseBlock, edid, baseBlock.Length)
            Dim extension As Byte() = {
                &H2, &H3, &H18, &H71,
                &H45, &H90, &H4, &H1F, &H13, &H2,
                &H23, &H9, &H7, &H7,
                &H83, &H1, &H0, &H0,
                &H65, &H3, &HC, &H0, &H10, &H0,
                &H1, &H1D, &H0, &HBC, &H52, &HD0, &H1E, &H20, &HB8, &H28, &H55, &H40, &H20, &HC2, &H31, &H0, &H0, &H1E}
            Array.Copy(extension, 0, edid, 128, extension.Length)
            SetChecksum(edid, 0)
            SetChecksum(edid, 128)
            Return edid
        End Function

        Private Shared Sub SetChecksum(edid As Byte(), start As Integer)
            Dim sum As Integer = 0
            For i As Integer = start To start + 126
                sum += edid(i)
            Next
            edid(start + 127) = CByte((256 - (sum Mod 256)) Mod 256)
        End Sub

    End Class

End Namespace
