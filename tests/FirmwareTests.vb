Imports ICSharpCode.SharpZipLib.Zip

Public Class FirmwareTests

    ''' <summary>
    ''' Test files are written beside the device file.
    ''' </summary>
    Private Shared ReadOnly Folder As String = Path.GetDirectoryName(DeviceFile)

    ''' <summary>An Intel hex record, with its checksum.</summary>
    Private Shared Function Record(ByVal type As Integer, ByVal address As Integer, ParamArray data() As Byte) As String
        ' Fields in Intel hex order: byte count, address high byte, address low byte, record type,
        ' then the data; the address must fit in 16 bits, or CByte throws OverflowException.
        Dim bytes As New List(Of Byte) From {CByte(data.Length), CByte(address >> 8), CByte(address And &HFF), CByte(type)}
        bytes.AddRange(data)
        ' The checksum makes all bytes sum to 0 mod 256, and the outer Mod turns 256 into 0.
        ' Example: Record(1, 0) has bytes 00 00 00 01, sum 1 and checksum 255, giving
        ' ":00000001FF".
        bytes.Add(CByte((256 - bytes.Sum(Function(b) b) Mod 256) Mod 256))
        Return ":" & String.Concat(bytes.Select(Function(b) b.ToString("X2")))
    End Function

    ''' <summary>Data in application block 37 (from &amp;HFFF80010) and boot block 0 (from &amp;HFFFFF000).</summary>
    Private Shared ReadOnly FirmwareHex As String = String.Join(vbCrLf,
        Record(4, 0, &HFF, &HF8), Record(0, &H10, 1, 2, 3, 4),
        Record(4, 0, &HFF, &HFF), Record(0, &HF000, &HAA, &H55),
        Record(5, 0, 0, 0, 0, 0), Record(1, 0)) & vbCrLf

    ''' <summary>
    ''' Returns the full path, which the tests hand to the form as ChosenFile.
    ''' </summary>
    Private Shared Function WriteFile(ByVal name As String, ByVal text As String) As String
        Dim file As String = Path.Combine(Folder, name)
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    ''' <summary>A .tsd archive holding the firmware as entry, encrypted with the program's code.</summary>
    Private Shared Function WriteTsd(ByVal entry As String) As String
        Dim file As String = Path.Combine(Folder, "firmware.tsd")
        ' Disposing the ZipOutputStream writes the archive's central directory and closes the
        ' file, so the archive is complete before the form reads it.
        Using zip As New ZipOutputStream(IO.File.Create(file))
            ' Setting Password makes SharpZipLib encrypt the entries that follow; the CDUnZipNET
            ' class applies DecryptCode as the password when DecryptFlag is set, so the two must
            ' match.
            zip.Password = "YOUR_DECRYPT_CODE"
            zip.PutNextEntry(New ZipEntry(entry))
            Dim data() As Byte = Text.Encoding.ASCII.GetBytes(FirmwareHex)
            zip.Write(data, 0, data.Length)
        End Using
        Return file
    End Function

    ''' <summary>A flash block as it is sent: &amp;HFF but for the data at offset.</summary>
    Private Shared Function Block(ByVal length As Integer, ByVal offset As Integer, ParamArray data() As Byte) As Byte()
        ' Example: Block(&H4000, &H10, 1, 2, 3, 4) is 16384 bytes of &HFF with 01 02 03 04 at
        ' offsets &H10 to &H13; CopyTo throws if the data runs past length.
        Dim bytes() As Byte = Enumerable.Repeat(CByte(&HFF), length).ToArray()
        data.CopyTo(bytes, offset)
        Return bytes
    End Function

    Private Shared Function Bytes(ByVal data As IEnumerable(Of Byte)) As String
        Return String.Join(" ", data.Select(Function(b) b.ToString("X2")))
    End Function

    Private Shared Function BigEndian(ByVal value As UInteger) As String
        ' BitConverter follows the machine's byte order, low byte first on little-endian machines,
        ' so reversing puts the high byte first: &H04C11DB7 becomes "04 C1 1D B7".
        Return Bytes(BitConverter.GetBytes(value).Reverse())
    End Function

    <Fact>
    Public Sub FirmwareUpdateSendsTheUsedBlocks()
        WriteDevice()
        ChosenFile = WriteFile("firmware.hex", FirmwareHex)
        WithForm(Sub(form)
                     ClearLog()
                     form.cmdFirmwareUpdate.PerformClick()
                     Assert.Equal({"Firmware Update done"}, Messages)

                     ' The two blocks the hex file touches, padded with &HFF to their full sizes:
                     ' &H4000 bytes for block 37 and &H1000 for block 0.
                     Dim block37() As Byte = Block(&H4000, &H10, 1, 2, 3, 4)
                     Dim block0() As Byte = Block(&H1000, 0, &HAA, &H55)
                     Dim log() As String = LogLines()
                     ' After the flash-size read, every request uses request &H40 and setup value
                     ' &H1500, and the index picks the step: 0 opens with one byte, 1 carries a
                     ' block header, 2 a 64-byte slice of the block, then index 3 is read and
                     ' index 4 written last.
                     Assert.Equal("IN 40 2006 0 00 02", log(0))
                     Assert.Equal("OUT 40 1500 0 02", log(1))
                     ' The block 37 header holds &H25 = 37, the length 00 00 40 00 and the
                     ' addresses FF F8 00 00 to FF F8 3F FF, and ends with the CRC of the whole
                     ' padded block.
                     Assert.Equal("OUT 40 1500 1 25 00 00 40 00 01 00 FF F8 00 00 FF F8 3F FF " & BigEndian(calculateCRC(block37)), log(2))
                     Assert.Equal("OUT 40 1500 2 " & Bytes(block37.Take(64)), log(3))
                     ' Block 37 takes 16384 / 64 = 256 packets, so block 0's header follows at 3 +
                     ' 256.
                     Assert.Equal("OUT 40 1500 1 00 00 00 10 00 00 40 FF FF F0 00 FF FF FF FF " & BigEndian(calculateCRC(block0)), log(3 + 256))
                     Assert.Equal("OUT 40 1500 2 " & Bytes(block0.Take(64)), log(4 + 256))
                     ' 256 packets for block 37 plus 4096 / 64 = 64 for block 0.
                     Assert.Equal(256 + 64, log.Count(Function(line) line.StartsWith("OUT 40 1500 2 ")))
                     ' The last two requests follow the 4 + 256 + 64 lines checked above.
                     Assert.Equal({"IN 40 1500 3 01", "OUT 40 1500 4 00"}, log.Skip(4 + 256 + 64))
                 End Sub)
    End Sub

    <Fact>
    Public Sub TsdArchiveGivesTheSameFirmwareAsTheHexFile()
        ' The &H2002 reply makes the device hardware version 2, which the form matches to the
        ' archive entry DENS_V2_384k.hex.
        WriteDevice("2002: 02")
        WithForm(Sub(form)
                     ChosenFile = WriteTsd("DENS_V2_384k.hex")
                     ' The entry's text must come back unchanged, trailing line break included.
                     Assert.Equal(FirmwareHex, form.GetUpdateFileString(ChosenFile, "DENS_V2_384k.hex"))
                     ClearLog()
                     form.cmdFirmwareUpdate.PerformClick()
                     Assert.Equal({"Firmware Update done"}, Messages)
                     ' Same count as for the hex file: the flash-size read, index 0, two headers,
                     ' 256 + 64 packets, the index-3 read and the index-4 write.
                     Assert.Equal(4 + 256 + 64 + 2, LogLines().Length)

                     ' Hardware version 2 reads its own entry, which this archive lacks.
                     ChosenFile = WriteTsd("Dens.hex")
                     Messages.Clear()
                     ClearLog()
                     form.cmdFirmwareUpdate.PerformClick()
                     ' Reading an entry the archive lacks fails in the CDUnZipNET class, which
                     ' sets ERR_FAILED, and no flash request may follow.
                     Assert.StartsWith("Error loading update file (2)", Messages.First())
                     Assert.DoesNotContain(LogLines(), Function(line) line.Contains(" 1500 "))
                 End Sub)
    End Sub

    <Fact>
    Public Sub UnknownRecordTypeFlashesNothing()
        WriteDevice()
        ' A type-2 record ahead of valid data must stop the update before any &H1500 request, so
        ' the whole file is parsed before flashing starts.
        ChosenFile = WriteFile("firmware.hex", Record(2, 0, 0, 0) & vbCrLf & FirmwareHex)
        WithForm(Sub(form)
                     form.cmdFirmwareUpdate.PerformClick()
                     Assert.Equal({"uncodierter Datentyp!"}, Messages)
                     Assert.DoesNotContain(LogLines(), Function(line) line.Contains(" 1500 "))
                 End Sub)
    End Sub

    <Fact>
    Public Sub BlockOfTheRunningProgramIsRefused()
        WriteDevice()
        ' The type-4 record puts the data at &HFFFEC000, which the test expects in used block 10
        ' and refused as part of the running program.
        ChosenFile = WriteFile("firmware.hex", String.Join(vbCrLf, Record(4, 0, &HFF, &HFE), Record(0, &HC000, 1, 2), Record(1, 0)))
        WithForm(Sub(form)
                     ' CONVERT_HEX_BIN itself is expected to return 0 and mark the block; only
                     ' UPDATE_FIRMWARE refuses it, by throwing.
                     Assert.Equal(0, CONVERT_HEX_BIN(ChosenFile, True))
                     Assert.True(UsedBlocks(10))
                     Assert.Equal("Try to write a block of the actual running program.", Assert.ThrowsAny(Of Exception)(Sub() UPDATE_FIRMWARE()).Message)

                     ClearLog()
                     form.cmdFirmwareUpdate.PerformClick()
                     Assert.Equal({"Error Updating Firmware!"}, Messages)
                     ' Through the button, the index-0 request is still sent, here with 01, but no
                     ' block header follows it.
                     Assert.Contains("OUT 40 1500 0 01", LogLines())
                     Assert.DoesNotContain(LogLines(), Function(line) line.StartsWith("OUT 40 1500 1 "))
                 End Sub)
    End Sub

    <Fact>
    Public Sub FlashSize128IsRefused()
        ' &H80 = 128 as the flash-size reply; the form is expected to make only that read, show
        ' one message and disable the update button.
        WriteDevice("2006: 80")
        WithForm(Sub(form)
                     ClearLog()
                     form.cmdFirmwareUpdate.PerformClick()
                     Assert.StartsWith("Update is not supported", Messages.Single())
                     Assert.Equal({"IN 40 2006 0 80"}, LogLines())
                     Assert.False(form.cmdFirmwareUpdate.Enabled)
                 End Sub)
    End Sub

    <Fact>
    Public Sub CrcIsTheRemainderOfTheShiftedData()
        ' x^32 mod &H104C11DB7 is &H04C11DB7, and x^33 mod it is twice that.
        Assert.Equal(&H4C11DB7UI, calculateCRC({&H1}))
        ' A leading zero byte leaves the result unchanged, which holds only when the register
        ' starts at 0.
        Assert.Equal(&H4C11DB7UI, calculateCRC({&H0, &H1}))
        ' Byte 2 gives twice the polynomial's low 32 bits, &H9823B6E, which is still below 2^32
        ' and needs no further reduction; this also shows that bits enter most significant first.
        Assert.Equal(&H9823B6EUI, calculateCRC({&H2}))
    End Sub

End Class
