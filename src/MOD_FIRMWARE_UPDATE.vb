Module MOD_FIRMWARE_UPDATE

    Public Const FLASH_MEM_SIZE As Integer = 512 * 1024 'max. size of one flash block
    Public Const FLASH_BLOCK_ANZ As Integer = 38 'number of flash blocks in STR912 device
    ''' <summary>
    ''' Index 0 is the highest-addressed block and index 37 the lowest. Blocks 0 to 7 are 4 KiB and
    ''' blocks 8 to 37 are 16 KiB, so 8 * 4 + 30 * 16 = 512 KiB, which matches FLASH_MEM_SIZE.
    ''' </summary>
    Public Block_Start(FLASH_BLOCK_ANZ - 1) As UInteger 'absolute start address of flash block (first address = 0h)
    Public Block_End(FLASH_BLOCK_ANZ - 1) As UInteger 'absolute end address of the flash block
    Public UsedBlocks(FLASH_BLOCK_ANZ - 1) As Boolean 'indicates which flash block is to be used
    Public Flash_Start_Adr As ULong
    Public Flash_Memory_Size As ULong
    Public Flash_Block_Anzahl As ULong
    ''' <summary>
    ''' Prog_Buff index 0 is absolute address &amp;HFFF80000 (Block_Start(37)), and its 524288
    ''' entries reach exactly &amp;HFFFFFFFF, because &amp;HFFF80000 + &amp;H80000 =
    ''' &amp;H100000000.
    ''' </summary>
    Public Prog_Buff(FLASH_MEM_SIZE - 1) As UShort 'Programm Buffer

    Function CONVERT_HEX_BIN(ByRef file As String, ByRef isFile As Boolean) As Byte
        '--------------------------------------------------------------------------------
        'Funktion: convert a hd file (intel hex format) into a binary format
        '--------------------------------------------------------------------------------
        ' Input parameters: file: name of the hex file or the hex content itself
        '                   isFile: True if file is the name of a hex file
        '                   return: 0 = success
        '                           1 = error
        ' Changed: 15.12.2008
        '--------------------------------------------------------------------------------

        Dim J As Integer
        Dim i As Integer
        Dim l As Integer
        Dim Ext_Segment As ULong
        Dim hexstring(4) As String
        Dim number_data_bytes As Integer
        Dim Adr As ULong
        Dim Record_Typ As Integer
        Dim temp_zeichen As String
        Dim HexIndex As Integer
        frmMain.sbProgressbar.Maximum = FLASH_BLOCK_ANZ
        frmMain.sbProgressbar.Value = 0

        On Error GoTo failed_conv
        Flash_Memory_Size = FLASH_MEM_SIZE  'For frmSettings
        Flash_Block_Anzahl = FLASH_BLOCK_ANZ 'For frmSettings

        '...setup the flash structure
        For i = 0 To FLASH_BLOCK_ANZ - 1
            UsedBlocks(i) = False 'Initialisieren für das mehrfache aufrufen der Funktion
        Next i


        Block_Start(0) = &HFFFFF000UI
        Block_End(0) = &HFFFFFFFFUI

        Block_Start(1) = &HFFFFE000UI
        Block_End(1) = &HFFFFEFFFUI

        Block_Start(2) = &HFFFFD000UI
        Block_End(2) = &HFFFFDFFFUI

        Block_Start(3) = &HFFFFC000UI
        Block_End(3) = &HFFFFCFFFUI

        Block_Start(4) = &HFFFFB000UI
        Block_End(4) = &HFFFFBFFFUI

        Block_Start(5) = &HFFFFA000UI
        Block_End(5) = &HFFFFAFFFUI

        Block_Start(6) = &HFFFF9000UI
        Block_End(6) = &HFFFF9FFFUI

        Block_Start(7) = &HFFFF8000UI
        Block_End(7) = &HFFFF8FFFUI

        Block_Start(8) = &HFFFF4000UI
        Block_End(8) = &HFFFF7FFFUI

        Block_Start(9) = &HFFFF0000UI
        Block_End(9) = &HFFFF3FFFUI

        Block_Start(10) = &HFFFEC000UI
        Block_End(10) = &HFFFEFFFFUI

        Block_Start(11) = &HFFFE8000UI
        Block_End(11) = &HFFFEBFFFUI

        Block_Start(12) = &HFFFE4000UI
        Block_End(12) = &HFFFE7FFFUI

        Block_Start(13) = &HFFFE0000UI
        Block_End(13) = &HFFFE3FFFUI

        Block_Start(14) = &HFFFDC000UI
        Block_End(14) = &HFFFDFFFFUI

        Block_Start(15) = &HFFFD8000UI
        Block_End(15) = &HFFFDBFFFUI

        Block_Start(16) = &HFFFD4000UI
        Block_End(16) = &HFFFD7FFFUI

        Block_Start(17) = &HFFFD0000UI
        Block_End(17) = &HFFFD3FFFUI

        Block_Start(18) = &HFFFCC000UI
        Block_End(18) = &HFFFCFFFFUI

        Block_Start(19) = &HFFFC8000UI
        Block_End(19) = &HFFFCBFFFUI

        Block_Start(20) = &HFFFC4000UI
        Block_End(20) = &HFFFC7FFFUI

        Block_Start(21) = &HFFFC0000UI
        Block_End(21) = &HFFFC3FFFUI

        Block_Start(22) = &HFFFBC000UI
        Block_End(22) = &HFFFBFFFFUI

        Block_Start(23) = &HFFFB8000UI
        Block_End(23) = &HFFFBBFFFUI

        Block_Start(24) = &HFFFB4000UI
        Block_End(24) = &HFFFB7FFFUI

        Block_Start(25) = &HFFFB0000UI
        Block_End(25) = &HFFFB3FFFUI

        Block_Start(26) = &HFFFAC000UI
        Block_End(26) = &HFFFAFFFFUI

        Block_Start(27) = &HFFFA8000UI
        Block_End(27) = &HFFFABFFFUI

        Block_Start(28) = &HFFFA4000UI
        Block_End(28) = &HFFFA7FFFUI

        Block_Start(29) = &HFFFA0000UI
        Block_End(29) = &HFFFA3FFFUI

        Block_Start(30) = &HFFF9C000UI
        Block_End(30) = &HFFF9FFFFUI

        Block_Start(31) = &HFFF98000UI
        Block_End(31) = &HFFF9BFFFUI

        Block_Start(32) = &HFFF94000UI
        Block_End(32) = &HFFF97FFFUI

        Block_Start(33) = &HFFF90000UI
        Block_End(33) = &HFFF93FFFUI

        Block_Start(34) = &HFFF8C000UI
        Block_End(34) = &HFFF8FFFFUI

        Block_Start(35) = &HFFF88000UI
        Block_End(35) = &HFFF8BFFFUI

        Block_Start(36) = &HFFF84000UI
        Block_End(36) = &HFFF87FFFUI

        Block_Start(37) = &HFFF80000UI 'letzter Block
        Block_End(37) = &HFFF83FFFUI

        ' Return das erste Byte das 32 Bit Addressfenster
        Flash_Start_Adr = Block_Start(37) 'letzter Block dahin flashen wo sonst nichts drauf bräuchte


        ' Gaps not covered by data records keep 255, and those bytes are still sent and included
        ' in each block's CRC.
        For J = 0 To Flash_Memory_Size - 1 '...with 0xff
            Prog_Buff(J) = 255
        Next J

        temp_zeichen = ""
        HexIndex = -1

        If isFile Then 'do sequential file reading in EACH case.
            ' File number 1 is fixed, and getNextChar and every FileClose rely on the same number.
            FileOpen(1, file, OpenMode.Input)
        Else
            'do sequential string reading in EACH case.
            temp_zeichen = file
        End If

        ' The loop leaves only through an end record, an unknown record type or a runtime error.
        ' Running out of input before an end record raises an error and returns 1.
        Do While True '...scan the entire file
            If isFile Then
                Do Until EOF(1)
                    temp_zeichen = InputString(1, 1) 'wait till frame start char found
                    If temp_zeichen = ":" Then
                        Exit Do
                    End If
                Loop
            Else
                ' In string mode, if no further ":" exists, the index runs past the end and the
                ' error handler returns 1. The record checksum is never read, because the next ":"
                ' search skips it together with CR/LF.
                Do Until getNextChar(isFile, temp_zeichen, HexIndex) = ":"  'wait till frame start char found
                Loop
            End If


            'now frame start char found -> start frame interpreting
            hexstring(0) = getNextChar(isFile, temp_zeichen, HexIndex) 'number data bytes
            hexstring(1) = getNextChar(isFile, temp_zeichen, HexIndex) 'number data bytes
            number_data_bytes = 16 * CONV_ASCII_TO_HEX(hexstring(0)) + CONV_ASCII_TO_HEX(hexstring(1)) 'convert into number of data bytes

            hexstring(0) = getNextChar(isFile, temp_zeichen, HexIndex) 'address
            hexstring(1) = getNextChar(isFile, temp_zeichen, HexIndex) 'address
            hexstring(2) = getNextChar(isFile, temp_zeichen, HexIndex) 'address
            hexstring(3) = getNextChar(isFile, temp_zeichen, HexIndex) 'address
            Adr = 4096 * CONV_ASCII_TO_HEX(hexstring(0)) + 256 * CONV_ASCII_TO_HEX(hexstring(1)) + 16 * CONV_ASCII_TO_HEX(hexstring(2)) + CONV_ASCII_TO_HEX(hexstring(3))

            hexstring(0) = getNextChar(isFile, temp_zeichen, HexIndex) 'typ
            hexstring(1) = getNextChar(isFile, temp_zeichen, HexIndex) 'tpy
            Record_Typ = 16 * CONV_ASCII_TO_HEX(hexstring(0)) + CONV_ASCII_TO_HEX(hexstring(1)) 'convert into record type

            Select Case Record_Typ 'analyze record typ
                Case 0 ' data record type
                    ' Data is placed only when the current extended segment is at or above
                    ' Flash_Start_Adr. Otherwise the record's data characters are left unread and
                    ' the next ":" search skips them.
                    If Ext_Segment >= Flash_Start_Adr Then
                        For l = 0 To number_data_bytes - 1
                            hexstring(0) = getNextChar(isFile, temp_zeichen, HexIndex) 'data byte
                            hexstring(1) = getNextChar(isFile, temp_zeichen, HexIndex) 'data byte
                            ' Each data byte arrives as two hex characters, low nibble stored
                            ' first and the high nibble added, e.g. "3A" gives 10 + 16 * 3 = 58.
                            ' The index is relative to Flash_Start_Adr: segment &HFFF80000 with
                            ' Adr &H0010 lands at Prog_Buff(&H10).
                            Prog_Buff(Ext_Segment - Flash_Start_Adr + Adr + l) = CONV_ASCII_TO_HEX(hexstring(1))
                            Prog_Buff(Ext_Segment - Flash_Start_Adr + Adr + l) = Prog_Buff(Ext_Segment - Flash_Start_Adr + Adr + l) + 16 * CONV_ASCII_TO_HEX(hexstring(0)) 'bytes werden in buffer geschrieben, Startadresse wird von .hex abgeschnitten!

                            '--------------------------------------------------------------------------------
                            'Detect which flash block shall be used by the write sequencer
                            '--------------------------------------------------------------------------------

                            For i = FLASH_BLOCK_ANZ - 1 To 0 Step -1
                                ' The scan runs from block 37 (lowest address) upward, so the
                                ' first block whose end is not below the address contains it. For
                                ' example, &HFFF84010 passes block 37 (end &HFFF83FFF) and marks
                                ' block 36.
                                If Ext_Segment + Adr + l <= Block_End(i) Then
                                    UsedBlocks(i) = True
                                    Exit For
                                End If
                            Next i
                        Next l
                    End If
                Case 1 ' end record type
                    For J = Flash_Block_Anzahl - 1 To 0 Step -1
                        For i = 0 To 15
                            'unused now
                        Next

                    Next J
                    FileClose(1)
                    CONVERT_HEX_BIN = 0
                    Exit Function
                Case 4 ' extended address record type
                    hexstring(0) = getNextChar(isFile, temp_zeichen, HexIndex)
                    hexstring(1) = getNextChar(isFile, temp_zeichen, HexIndex)
                    hexstring(2) = getNextChar(isFile, temp_zeichen, HexIndex)
                    hexstring(3) = getNextChar(isFile, temp_zeichen, HexIndex)
                    Ext_Segment = 4096 * CONV_ASCII_TO_HEX(hexstring(0)) + 256 * CONV_ASCII_TO_HEX(hexstring(1)) + 16 * CONV_ASCII_TO_HEX(hexstring(2)) + CONV_ASCII_TO_HEX(hexstring(3))
                    ' A type 4 record holds the upper 16 address bits, e.g. "FFF8" gives
                    ' &HFFF80000.
                    Ext_Segment = Ext_Segment * 65536
                    If frmMain.sbProgressbar.Value < frmMain.sbProgressbar.Maximum Then
                        ' The bar advances once per type 4 record and wraps to 0 at its maximum.
                        frmMain.sbProgressbar.Increment(frmMain.sbProgressbar.Step)
                    Else
                        frmMain.sbProgressbar.Value = 0
                    End If

                    Application.DoEvents()
                Case 5 ' start address record type
                    ' A type 5 record carries a 4-byte start address, i.e. 8 hex characters, which
                    ' are read and discarded.
                    For J = 0 To 7
                        hexstring(0) = getNextChar(isFile, temp_zeichen, HexIndex)
                    Next J
                Case Else
                    ' Record types other than 0, 1, 4 and 5 (e.g. 2 or 3) abort the conversion
                    ' with result 1.
                    MsgBox("uncodierter Datentyp!")
                    FileClose(1)
                    CONVERT_HEX_BIN = 1
                    Exit Function
            End Select
            'analyze record typ

        Loop 'scan file

' Reached only through On Error, since every normal exit leaves the function earlier.
failed_conv:
        MsgBox("Fehler beim einlesen der HEX Datei!")
        CONVERT_HEX_BIN = 1
        FileClose(1)
    End Function

    ''' <summary>
    ''' In file mode, reads one character from file number 1. In string mode, pre-increments
    ''' hexIndex, so a start value of -1 yields index 0 first. Reading past the end raises an error
    ''' in either mode.
    ''' </summary>
    Function getNextChar(ByRef isFile As Boolean, ByRef hexStr As String, ByRef hexIndex As Integer) As String
        If isFile Then
            Return InputString(1, 1)
        Else
            hexIndex += 1

            Return hexStr(hexIndex)
        End If
    End Function

    ''' <summary>
    ''' Digits and uppercase A to F map to 0 to 15, e.g. "7" is 55 - 48 = 7 and "C" is 67 - 55 = 12.
    ''' Lowercase letters give values above 15.
    ''' </summary>
    Private Function CONV_ASCII_TO_HEX(ByVal ch As String) As UShort
        '--------------------------------------------------------------------------------
        ' Funktion
        '--------------------------------------------------------------------------------
        ' Beschreibung   Konvert ein ASCII - Zeichen in 4-Bit hex value
        '--------------------------------------------------------------------------------
        ' Parameters    ch   : ASCII - Zeichen
        ' Changed:     16.05.95
        '--------------------------------------------------------------------------------

        If (Asc(ch) < 58) Then
            '0...9 = ASCII+48
            CONV_ASCII_TO_HEX = Asc(ch) - 48
        Else  'char's from 58 on are at least of ASCII A...F
            'A...F = ASCII+55
            CONV_ASCII_TO_HEX = Asc(ch) - 55
        End If

    End Function

    Public Function UPDATE_FIRMWARE() As Byte
        '--------------------------------------------------------------------------------
        'Funktion: Firmware update
        '--------------------------------------------------------------------------------
        ' Input parameters: not used
        '                   return: 	0=success 
        '                           errors raise an exception
        ' Sending: 1. Bytes to send indicate the number of blocks to flash
        '          2. Each block is send to the device in chunks of 64 bytes. Between each 
        '             block the CRC value is sent
        ' Changed: 19.12.2008
        '--------------------------------------------------------------------------------

        Dim j As Long
        Dim k As Short
        Dim l As Long
        Dim m As Integer
        Dim BlockLength As UInteger
        Dim NumberBlocks As UShort
        Dim NumberUsedBlocks As Byte
        Dim Data_Block(0) As Byte
        Dim Error_Code As USBIOCOMLib.USBIOCOM_ERR_CODES
        Dim CRC As UInteger = &HFFFFFFFFUI
        USB_Byte_Buffer = New Byte(63) {}

        ' Flash_Block_Anzahl is set only by CONVERT_HEX_BIN, so that function must have run first.
        ' With the default of 38, no used block trips the count check below.
        Dim start_BlockToFlash As ULong = Flash_Block_Anzahl
        Dim end_BlockToFlash As Integer = 23
        Dim start_BlockToFlash_app As Integer = 37

        ' On a 384 KiB part, used blocks 30 to 37 are rejected while counting, and the application
        ' range ends at block 29 instead of 37.
        If (MpuFlashSize = 384) Then
            start_BlockToFlash = 30
            start_BlockToFlash_app = 29
        End If

        '-------------------------------------------------------------------------
        'count how many blocks shall be written
        '-------------------------------------------------------------------------

        For l = (Flash_Block_Anzahl - 1) To 0 Step -1 'Die Anzahl der verwendeten Blöcke kann von der Anzahl in 
            'in der ursprünglichen Datei abweichen!
            If UsedBlocks(l) = True Then
                ' At most 38 blocks can be marked, so a Byte suffices.
                NumberUsedBlocks = NumberUsedBlocks + 1
                If l >= start_BlockToFlash Then Throw New Exception("Error numberUsedBlocks") ' exception CPU start block=30 BOOTFLASH für STR910 (384k, vorher 512k)
            End If

        Next l

        'send number of used flash blocks to the device
        ReDim USB_Byte_Buffer(0)
        USB_Byte_Buffer(0) = NumberUsedBlocks
        ' The fourth argument marks the phase in order: 0 block count, 1 block header, 2 data
        ' chunk, 3 status read, 4 finalise. The buffer is resized before each one, to 1, 19, 64, 2
        ' and 1 bytes.
        Error_Code = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_FIRMWAREUPDATE, VENDOR_REQ_DIR.USBIOCOM_Dir_Host_to_Device, 0, 0)

        If Error_Status = USBIOCOMLib.USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then ' Data OUT 
            'ok
        Else
            Throw New Exception("USB error.")
        End If

        '---------------------------------------------------------------------------------
        'Loop to transfer all blocks containing data to be flashed to the device
        '---------------------------------------------------------------------------------

        '---------Formular Progressbar hier für firmware update
        frmMain.sbProgressbar.Maximum = NumberUsedBlocks
        frmMain.sbProgressbar.Step = 1
        frmMain.sbProgressbar.Value = 0

        ' Blocks go out from index 37 down to 0, that is, in ascending address order. The count
        ' sent earlier matches the headers that follow unless an exception ends the transfer.
        For l = (start_BlockToFlash - 1) To 0 Step -1 'BOOLOADERS MITNEHMEN!!!
            If UsedBlocks(l) = True Then
                '-------------------------------------------------------------------------------
                'calculate and transfer information about the block to be send
                '-------------------------------------------------------------------------------

                If frmMain.sbProgressbar.Value < frmMain.sbProgressbar.Maximum Then
                    frmMain.sbProgressbar.Increment(frmMain.sbProgressbar.Step)
                Else
                    frmMain.sbProgressbar.Value = 0
                End If
                System.Windows.Forms.Application.DoEvents()

                'write only if it is not the current app!

                If (l >= 0 And l <= 3) Or (l >= end_BlockToFlash And l <= start_BlockToFlash_app) Then 'FLRC200: hier müssen ein und ausschaltprogramm auch in den flashblock

                    BlockLength = Block_End(l) - Block_Start(l) + 1 'byte count of current flash block calculated from ABSOLUTE flash addresses 
                    ' Every block here is 4096 or 16384 bytes, so this gives 64 or 256 chunks
                    ' exactly and the Mod check adds none.
                    NumberBlocks = BlockLength / 64
                    If BlockLength Mod 64 <> 0 Then
                        NumberBlocks = NumberBlocks + 1
                    End If
                    ReDim Data_Block(BlockLength - 1)
                    '---------------------------------------------------------
                    'put the flash block into a byte buffer (must work with absolute addresses!)
                    '---------------------------------------------------------
                    For m = 0 To BlockLength - 1
                        ' Block_Start minus Flash_Start_Adr gives the buffer offset, e.g. block 36
                        ' starts at &HFFF84000 - &HFFF80000 = &H4000.
                        Data_Block(m) = Prog_Buff(m + Block_Start(l) - Flash_Start_Adr)
                    Next m

                    '------------------------------------------------------------------------
                    'calculate the CRC value of the selected flash block
                    '------------------------------------------------------------------------
                    CRC = calculateCRC(Data_Block)

                    ' The 19-byte header is sent big-endian, since GetBytes yields least
                    ' significant byte first. Byte 0 is the block index, 1 to 4 the length, 5 to 6
                    ' the chunk count, 7 to 10 the start, 11 to 14 the end, and 15 to 18 the CRC.
                    ' For block 0 the length 4096 goes out as 00 00 10 00 and the chunk count 64
                    ' as 00 40.
                    ReDim USB_Byte_Buffer(18)
                    USB_Byte_Buffer(0) = l
                    USB_Byte_Buffer(1) = BitConverter.GetBytes(BlockLength)(3) 'MSB
                    USB_Byte_Buffer(2) = BitConverter.GetBytes(BlockLength)(2)
                    USB_Byte_Buffer(3) = BitConverter.GetBytes(BlockLength)(1)
                    USB_Byte_Buffer(4) = BitConverter.GetBytes(BlockLength)(0) 'LSB
                    USB_Byte_Buffer(5) = BitConverter.GetBytes(NumberBlocks)(1) 'MSB
                    USB_Byte_Buffer(6) = BitConverter.GetBytes(NumberBlocks)(0) 'LSB
                    '-------------------------------------------------------------------
                    'IMPORTANT: write is passed the ABSOLUTE flash addresses!!!
                    '-------------------------------------------------------------------
                    USB_Byte_Buffer(7) = BitConverter.GetBytes(Block_Start(l))(3) 'MSB
                    USB_Byte_Buffer(8) = BitConverter.GetBytes(Block_Start(l))(2)
                    USB_Byte_Buffer(9) = BitConverter.GetBytes(Block_Start(l))(1)
                    USB_Byte_Buffer(10) = BitConverter.GetBytes(Block_Start(l))(0) 'LSB
                    USB_Byte_Buffer(11) = BitConverter.GetBytes(Block_End(l))(3) 'MSB
                    USB_Byte_Buffer(12) = BitConverter.GetBytes(Block_End(l))(2)
                    USB_Byte_Buffer(13) = BitConverter.GetBytes(Block_End(l))(1)
                    USB_Byte_Buffer(14) = BitConverter.GetBytes(Block_End(l))(0) 'LSB

                    USB_Byte_Buffer(15) = BitConverter.GetBytes(CRC)(3) 'MSB
                    USB_Byte_Buffer(16) = BitConverter.GetBytes(CRC)(2)
                    USB_Byte_Buffer(17) = BitConverter.GetBytes(CRC)(1)
                    USB_Byte_Buffer(18) = BitConverter.GetBytes(CRC)(0) 'LSB

                    Error_Code = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_FIRMWAREUPDATE, VENDOR_REQ_DIR.USBIOCOM_Dir_Host_to_Device, 0, 1)
                    If Error_Status = USBIOCOMLib.USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then ' Data OUT 
                        'wenn kein fehler
                    Else
                        Throw New Exception("USB error.")
                    End If

                    '--------------------------------------------------------------------
                    'transfer byte by byte of selected block to the device (Data_Block)
                    '--------------------------------------------------------------------
                    ReDim USB_Byte_Buffer(63)
                    j = 0
                    '------------------------------------------------------------
                    'transfers must be done absolutely (Prog_Buff)
                    '------------------------------------------------------------

                    For j = Block_Start(l) - Flash_Start_Adr To Block_End(l) - Flash_Start_Adr

                        If (l >= 0 And l <= 3) Or (l >= end_BlockToFlash And l <= start_BlockToFlash_app) Then 'FLRC200: folgende ifs für die kompatibilität falls im file noch der schalter drin ist.
                            ' Narrowing to Byte requires every Prog_Buff entry to hold 0 to 255,
                            ' otherwise an overflow is raised.
                            USB_Byte_Buffer(k) = Prog_Buff(j)
                            'Die Datenmenge darf hier NICHT verringert werden, denn sonst ist die Berechnung einer
                            'gültigen Signatur nach dem Updaten nicht möglich und die Update Struktur wird beschädigt!
                            If k = 63 Or j = (Block_End(l) - Flash_Start_Adr) Then
                                k = 0
                                'transfer - each time if the package is full or if the last block is reached
                                Error_Code = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_FIRMWAREUPDATE, VENDOR_REQ_DIR.USBIOCOM_Dir_Host_to_Device, 0, 2)
                                If Error_Code = USBIOCOMLib.USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                                    If Error_Status = USBIOCOMLib.USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                                    Else
                                        Throw New Exception("USB error 2.")
                                    End If

                                Else
                                    Throw New Exception("USB error 1.")
                                End If

                                ReDim USB_Byte_Buffer(63)
                                For k = 0 To 63
                                    USB_Byte_Buffer(k) = 0
                                    'initialise Usb_Byte_Buffer with 0
                                Next k
                                ' The For k loop leaves k at 64, so it must be reset before
                                ' filling the next chunk.
                                k = 0
                            Else
                                k = k + 1
                            End If
                        Else
                            Throw New Exception("Used Block in wrong ROM region.")
                        End If
                    Next j


                Else 'FLRC200 ++ abfangen des zu überschreibenden Blockes
                    Throw New Exception("Try to write a block of the actual running program.")
                End If

            End If
        Next l

        '---------------------------------------------------------------------------------
        'Loop to query the status of the write sequencer
        '---------------------------------------------------------------------------------
        ReDim USB_Byte_Buffer(1)
        ' The buffer is read back after this request, and only a first byte of 1 lets the finalise
        ' request go out.
        Error_Code = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_FIRMWAREUPDATE, VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, 0, 3)
        If USB_Byte_Buffer(0) = 1 Then
            '-----------------------------------------------------------------------------
            'write the last block status value to the device to finalise the action
            '------------------------------------------------------------------------------

            ReDim USB_Byte_Buffer(0)
            Error_Code = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_FIRMWAREUPDATE, VENDOR_REQ_DIR.USBIOCOM_Dir_Host_to_Device, 0, 4)
            If Error_Status = USBIOCOMLib.USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then ' Data OUT 
                'ok
            Else
                Throw New Exception("USB error.")
            End If
        Else
            Throw New Exception("Not all blocks where written successfully.")
        End If


    End Function

    ''' <summary>
    ''' Plain polynomial division with &amp;H04C11DB7: register starts at 0, bits enter MSB first,
    ''' and there is no reflection or final XOR. An empty array returns 0.
    ''' </summary>
    Public Function calculateCRC(ByVal bytes() As Byte) As UInteger

        Dim Bit As Byte = 0
        Dim I, J, D, CRC1, Length As UInteger
        Dim Polynomial As UInteger = &H4C11DB7 'CRC Modell

        CRC1 = 0

        '-----------------------------------------------------------------------------------
        '%   The content of the CRC register CRC is initiated with zero. 
        '   Then, every bit of the input data_word is taken and used to calculate the 
        '   CRC in order to produce a new CRC value. 
        '-----------------------------------------------------------------------------------

        Length = bytes.Length
        If Length > 0 Then
            For J = 0 To (Length - 1) '( j = 0 ; j < Length; j++)
                Bit = bytes(J)

                For I = 0 To 7 '( int i = 0; i < 8; i++)
                    '/*handle the MSB in CRC register will be shifted out during data shift*/
                    If (CRC1 And &H80000000) Then
                        D = 1 '(0x01)
                    Else
                        D = 0  '0x00
                    End If

                    CRC1 <<= 1 'crc = crc << 1; /*shiftout the CRC register*/

                    If (Bit And &H80) Then
                        CRC1 = CRC1 Or 1 '/*shift the data into CRC register*/
                    End If
                    Bit <<= 1 ' data_byte = data_byte << 1; /*To enter next bit of 8-bit data into CRC register*/
                    If (D) Then
                        ' /* if the  value of of CRC register bit 32 is not equal to the first bit 
                        CRC1 = CRC1 Xor Polynomial 'of data , then CRC=CRC(xor)generator
                    End If
                Next

            Next
            '--------------------------------------------------------------------------------
            '% The value of the CRC register was changed to Ch CRC(0:31) after every data bit 
            '  was entered into the register. However, after all bits of the input data are 
            '  shifted into the CRC register, the contents of the CRC register should be 
            '  shifted until all input data bits are out of CRC register.

            For I = 0 To 31 ' (int i = 0; i < 32; i++)
                If (CRC1 And &H80000000) Then ' /*handle the MSB in CRC register will be shifted out during data shift*/
                    D = 1 ' D=(0x01L);
                Else
                    D = 0
                End If

                CRC1 <<= 1

                'crc=crc<<1;  /* shiftout the CRC register*/
                If (D) Then
                    CRC1 = CRC1 Xor Polynomial ' crc = crc ^ CCITT32;    /* Set the next data bit in CRC */
                End If

            Next

            calculateCRC = CRC1
        Else
        End If

    End Function
End Module
