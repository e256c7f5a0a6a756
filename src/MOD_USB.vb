' Drives a USB measuring device through the USBIOCOM COM interface and copies its replies into
' module fields and controls on frmMain. INIT_USB builds the COM objects and enumerates devices,
' and USB_OPEN_DEVICE configures the first device, binds three pipes and then runs USB_GET_STATUS
' to fill the info fields. Every service call goes through USB_SD_SERVICE_REQ, which picks a
' decoder by service code and passes the transfer to USB_VENDOR_REQUEST on endpoint 0.
' USB_Byte_Buffer is the one payload both ways: callers fill it before a host-to-device call, and
' each successful read resizes and refills it. Device_Connected gates all of this: requests only
' go out once it is CONNECTED, and only USB_OPEN_DEVICE sets that value.
Option Explicit On
Imports USBIOCOMLib

Module MOD_USB

    ''' <summary>
    ''' Selects one of three AD readings: lamp on corrected, lamp on uncorrected, lamp off
    ''' uncorrected.
    ''' </summary>
    Public Enum SWITCHES_AD_WERTE
        AD_LAMPE_EIN_KORR = 0
        AD_LAMPE_EIN_UNKORR = 1
        AD_LAMPE_AUS_UNKORR = 2
    End Enum

    ''' <summary>
    ''' Vendor request codes (bRequest). In this module only USB_VENDOR_REQ_SD_SERVICE is sent; the
    ''' specific service code travels in the request's value field.
    ''' </summary>
    Public Enum SWITCHES_FLASH_VENDOR_REQUEST
        USB_VENDOR_REQ_DISCONN_DEV = 0
        USB_VENDOR_REQ_EEPROM = 1
        USB_VENDOR_REQ_SERIEN_NR = 6
        USB_VENDOR_REQ_READ_STATUS = 16
        USB_VENDOR_REQ_PROG_FLASH_INT = 17
        USB_VENDOR_REQ_BLOCK_ERASE_AT_ADR = 18
        USB_VENDOR_REQ_WRITE_FLASH = 19
        USB_VENDOR_REQ_READ_FLASH = 20
        USB_VENDOR_REQ_ERASE_UNLOCKED_BLOCKS = 21

        USB_VENDOR_REQ_BLOCK_ERASE_INT = 24
        USB_VENDOR_REQ_WRITE_INT_FLASH = 25

        USB_VENDOR_REQ_BLOCK_ADR_EXT_FLASH = 32
        USB_VENDOR_REQ_BLOCK_SIZE_EXT_FLASH = 33
        USB_VENDOR_REQ_BLOCK_ADR_INT_FLASH = 34
        USB_VENDOR_REQ_BLOCK_SIZE_INT_FLASH = 35
        USB_VENDOR_REQ_PROG_FLASH_EXT = 40
        USB_VENDOR_REQ_BLOCK_ERASE_EXT_FLASH = 48
        USB_VENDOR_REQ_WRITE_EXT_FLASH = 49
        USB_VENDOR_REQ_READ_EXT_FLASH = 50
        USB_VENDOR_REQ_CHIP_ERASE_EXT_FLASH = 51

        ''' <summary>
        ''' Every USB_SD_SERVICE_REQ transfer uses this request number, with a code from
        ''' SWITCHES_USB_SERVICE_REQUEST as its value.
        ''' </summary>
        USB_VENDOR_REQ_SD_SERVICE = &H40
        USB_VENDOR_REQ_SD_WD = &H50
    End Enum

    ''' <summary>
    ''' Service codes that USB_SD_SERVICE_REQ passes as the vendor request value. They are grouped
    ''' by their high byte, and a code with no Case there only produces an error box.
    ''' </summary>
    Public Enum SWITCHES_USB_SERVICE_REQUEST
        USB_SERVICE_REQUEST_DATA_FORMAT = &H1
        USB_SERVICE_REQUEST_ACKN_PC = &H2
        USB_SERVICE_REQUEST_ACKN_ERROR = &H3

        USB_SERVICE_REQUEST_REFERENZ_MESSEN = &H1000
        USB_SERVICE_REQUEST_PROBE_MESSEN = &H1001
        USB_SERVICE_REQUEST_CALIBRATION = &H1002
        USB_SERVICE_TASTE_START = &H1100
        USB_SERVICE_PRESS_BUTTON = &H1101

        USB_SERVICE_REQUEST_FIRMWAREUPDATE = &H1500

        USB_SERVICE_REQUEST_SERIENNUMMER = &H2000
        USB_SERVICE_REQUEST_DEVICE_TYPE = &H2001
        USB_SERVICE_REQUEST_HARDWARE_VERSION = &H2002
        USB_SERVICE_REQUEST_FIRMWARE_VERSION = &H2003
        USB_SERVICE_REQUEST_FIRMWARE_DATUM = &H2004
        USB_SERVICE_REQUEST_MATRIX_VERSION = &H2005
        USB_SERVICE_REQUEST_FLASH_SIZE = &H2006

        USB_SERVICE_REQUEST_MESSMODE = &H3000
        USB_SERVICE_REQUEST_POLFILTER = &H3001
        USB_SERVICE_REQUEST_WEISSBEZUG = &H3002
        USB_SERVICE_REQUEST_DICHTEFILTER = &H3003
        USB_SERVICE_REQUEST_AD_V2_FLG = &H3004

        USB_SERVICE_REQUEST_BEEP_ENABLE = &H4000

        USB_SERVICE_REQUEST_AD_VALUE = &H5000
        USB_SERVICE_REQUEST_AD_PROBE_AKTUELL = &H5001
        USB_SERVICE_REQUEST_SENSOR_MATRIX = &H5002
        USB_SERVICE_REQUEST_I_LED = &H5003
        USB_SERVICE_REQUEST_LED = &H5004
        USB_SERVICE_REQUEST_ABS_WHITE_D31 = &H5005
        USB_SERVICE_REQUEST_COUNTER = &H5006
        USB_SERVICE_REQUEST_SENSOR_OFFSET_D = &H5007
        USB_SERVICE_REQUEST_TEST_DIS_SEG = &H5008
        USB_SERVICE_REQUEST_AD_TRANSMISSON = &H5009
        USB_SERVICE_REQUEST_SENSOR_OFFSET_T = &H500A
        USB_SERVICE_REQUEST_UV_DEN_KORR = &H500B
        USB_SERVICE_REQUEST_RESET_SENSOR_MATRIX = &H500C

        USB_SERVICE_REQUEST_SLOPE_D = &H5100
        USB_SERVICE_REQUEST_SLOPE_T = &H5101

        USB_SERVICE_REQUEST_PROBE_AKTUELL = &H6000
        USB_SERVICE_REQUEST_DENSITY_GRAPH = &H6001
        USB_SERVICE_REQUEST_REMISSION = &H6002
        USB_SERVICE_REQUEST_Lab = &H6003

        USB_SERVICE_REQUEST_EXT_FLASH = &HF000
        USB_SERVICE_REQUEST_INT_FLASH = &HF001
        USB_SERVICE_REQUEST_INIT_EEPROM = &HF002
    End Enum

    ''' <summary>
    ''' Two choices of white reference, numbered 0 and 1.
    ''' </summary>
    Public Enum SWITCHES_WEISSBEZUG
        WEISSBEZUG_PAP = 0
        WEISSBEZUG_ABS = 1
    End Enum


    ''' <summary>
    ''' Transfer direction tested by USB_VENDOR_REQUEST and USB_SD_SERVICE_REQ. Any value other than
    ''' these two makes USB_VENDOR_REQUEST do no transfer.
    ''' </summary>
    Public Enum VENDOR_REQ_DIR
        USBIOCOM_Dir_Host_to_Device = 0
        USBIOCOM_Dir_Device_to_Host = 1
    End Enum

    ''' <summary>
    ''' Values held in Device_Connected. This module only sets NOT_INITIALIZED and CONNECTED.
    ''' </summary>
    Public Enum USB_CONNECTION_STATUS
        USB_Device_NOT_INITIALIZED = 0
        USB_Device_NOT_CONNECTED = 1
        USB_Device_CONNECTED = 2
    End Enum

    ''' <summary>
    ''' MeasMode takes these values from the one-byte reply to the MESSMODE service request.
    ''' </summary>
    Public Enum MEASUREMENT_MODES
        MODE_D = 0
        MODE_D_Per = 1
        MODE_T = 2
        MODE_T_Per = 3
        MODE_DE = 4
    End Enum

    ''' <summary>
    ''' Module-wide status field. USB_OPEN_DEVICE declares its own local of the same name, so its
    ''' calls leave this one unchanged.
    ''' </summary>
    Public Error_Status As USBIOCOM_ERR_CODES
    ''' <summary>
    ''' Shared payload for every vendor request. A successful read with data is redimensioned to
    ''' exactly the reply length. A failed or empty read keeps the previous contents, so decoders
    ''' have to test the return code as well as UBound.
    ''' </summary>
    Public USB_Byte_Buffer() As Byte
    Public USB_Anzahl_Bytes_Buffer As Short
    Public USB_Devices As Integer
    Public intbuffer(), intbuffer2() As Integer
    Public buf() As Byte
    Public mintCurFrame As Short
    Public fileopen_Renamed As Boolean
    ''' <summary>
    ''' Holds a USB_CONNECTION_STATUS value. Its default of 0 equals NOT_INITIALIZED until
    ''' USB_OPEN_DEVICE runs.
    ''' </summary>
    Public Device_Connected As Integer
    Public MeasMode As MEASUREMENT_MODES

    ''' <summary>
    ''' Reuses the measurement mode numbers 0 and 2 so the PROBE_AKTUELL decoder can compare them
    ''' with the mode byte sent by the device.
    ''' </summary>
    Public Enum PROBE_AKTUELL
        PROBE_AKTUELL_REFLEKTION = MEASUREMENT_MODES.MODE_D
        PROBE_AKTUELL_TRANSMISSION = MEASUREMENT_MODES.MODE_T
    End Enum

    Public s_Serien_Nr As String
    Public b_HardwareVersion As Byte
    ''' <summary>
    ''' i_Firmware is major*100 + minor, built from the two-byte firmware version reply. It stays 0
    ''' until that read succeeds.
    ''' </summary>
    Public i_Firmware, i_Firmware_HB, i_Firmware_LB As Integer
    Public i_Receive_Flg As Integer
    ''' <summary>
    ''' Keeps 512 unless the FLASH_SIZE request sets 128 or 384.
    ''' </summary>
    Public MpuFlashSize As Integer = 512
    Public Act_Mode, Act_Color, Act_Meastype As Integer
    ''' <summary>
    ''' Four density values filled by the PROBE_AKTUELL decoder. Channels the reply does not carry
    ''' are set to 0.
    ''' </summary>
    Public Act_Density(3) As Double
    Public Act_DensityGraph(30) As Double
    Public Act_Remission(30) As Double
    Public Act_Lab(2) As Double
    Public Act_AD(7) As Integer
    Public Act_AD_AllChannel(20) As Integer



    ''' <summary>
    ''' EP1 IN is used both as the maximum transfer size passed to AddInterface and as the size of
    ''' each read buffer started on that pipe.
    ''' </summary>
    Public Const USB_BUFFER_SIZE_EP1_IN As Integer = 64000
    Public Const USB_BUFFER_ANZAHL_EP1_IN As Short = 5
    ''' <summary>
    ''' This 64 is also the capacity of the buffer for any device-to-host vendor request, so a reply
    ''' is capped at 64 bytes. The 62-byte DENSITY_GRAPH reply is the largest one decoded here.
    ''' </summary>
    Public Const USB_BUFFER_SIZE_EP2_IN As Short = 64
    Public Const USB_BUFFER_ANZAHL_EP2_IN As Short = 5

    Public Const SIZE_EP1_IN_HEADER As Short = 10


    ''' <summary>
    ''' Opens the device if at least one is enumerated; otherwise it only updates the status bar.
    ''' </summary>
    Sub INIT_USB()
        Dim ret As Integer
        ' Gives the shared buffer one element, so UBound calls and the one-byte send path in
        ' USB_VENDOR_REQUEST work before any read has happened.
        ReDim USB_Byte_Buffer(0)
        'Init Device Class
        frmMain.USBDevice = New USBIOInterface3
        frmMain.USBPipe_EP1_OUT = New USBIOInterface3
        frmMain.USBPipe_EP1_IN = New USBIOInterface3
        frmMain.USBPipe_EP2_INT_IN = New USBIOInterface3
        'Init all connected Device
        frmMain.USBDevice.EnablePnPNotification("{AA2DC37B-7CA8-42cb-8470-C37162A5B0E1}", ret)
        frmMain.USBDevice.EnumerateDevices("{AA2DC37B-7CA8-42cb-8470-C37162A5B0E1}", USB_Devices)
        ' USB_OPEN_DEVICE always opens device index 0, so with several devices attached only the
        ' first one is used.
        If USB_Devices >= 1 Then
            USB_OPEN_DEVICE()
        Else
            frmMain.sbStatus.Items("stConnectionStatus").Text = "DENS not connected"
        End If
    End Sub

    ''' <summary>
    ''' Sends one vendor control request on endpoint 0 and returns the USBIOCOM status. Direction 0
    ''' sends USB_Byte_Buffer, and direction 1 reads up to 64 bytes back into it. Any failure shows
    ''' the driver's error text unless ignore_stall is set and the error is a STALL. In that case
    ''' the STALL code is still returned, but no box is shown.
    ''' </summary>
    Function USB_VENDOR_REQUEST(ByRef direction As Integer, ByRef request As Integer, ByRef value As Integer, ByRef Index As Integer, Optional ByVal ignore_stall As Boolean = False) As USBIOCOM_ERR_CODES
        'Device Control Requests are always sent via Endpoint 0 (Control)

        Dim i, ii, l As Integer
        Dim data As Array
        Dim ResultError As Integer

        ' No transfer happens in the NOT_INITIALIZED state. NOT_CONNECTED returns DEVICE_NOT_FOUND
        ' after a message box.
        If Device_Connected = USB_CONNECTION_STATUS.USB_Device_NOT_INITIALIZED Then
        ElseIf Device_Connected = USB_CONNECTION_STATUS.USB_Device_NOT_CONNECTED Then
            MsgBox("Device not connected", MsgBoxStyle.Critical)
            Return USBIOCOM_ERR_CODES.USBIO_ERR_DEVICE_NOT_FOUND
        Else
            'Aufrufen der USB vendor request
            'USB 1.1 data shortened to 8 byte. In USB 2.0 specification , 64 Byte

            If direction = VENDOR_REQ_DIR.USBIOCOM_Dir_Host_to_Device Then
                'bytes are send to device
                If UBound(USB_Byte_Buffer) > 0 Then
                    ' The COM method takes a System.Array, so the bytes are copied element by
                    ' element into a new Byte array of the same length.
                    data = Array.CreateInstance(GetType(Byte), UBound(USB_Byte_Buffer) + 1)
                    For ii = 0 To UBound(USB_Byte_Buffer)
                        data.SetValue(USB_Byte_Buffer(ii), ii)
                    Next
                Else
                    ' A buffer of one element, or one just reset by ReDim(0), sends exactly one
                    ' byte. This path can never send an empty data stage.
                    data = Array.CreateInstance(GetType(Byte), 1)
                    data.SetValue(USB_Byte_Buffer(0), 0)
                End If
                ' For outgoing requests the service code goes in value and the caller's Index in
                ' index. The payload is whatever USB_Byte_Buffer holds at the moment of the call.
                frmMain.USBDevice.ClassOrVendorOutRequest(data, 0, 2, 0, 0, request, value, Index, ResultError)
            ElseIf direction = VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host Then
                'bytes are to be received
                data = Array.CreateInstance(GetType(Byte), USB_BUFFER_SIZE_EP2_IN)
                ' l is passed in as the buffer capacity and comes back as the number of bytes
                ' actually received.
                l = USB_BUFFER_SIZE_EP2_IN
                frmMain.USBDevice.ClassOrVendorInRequest(data, l, 0, 2, 0, 0, request, value, Index, ResultError)

                ' The shared buffer is replaced only on success with at least one byte. For
                ' example, a 3-byte reply leaves UBound(USB_Byte_Buffer) = 2.
                If l > 0 And ResultError = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                    ReDim USB_Byte_Buffer(l - 1)
                    For i = 0 To l - 1
                        USB_Byte_Buffer(i) = data.GetValue(i)
                    Next i
                End If
            End If
            ErrorToString(ResultError)
            ' With ignore_stall set, a STALL passes quietly. The FLASH_SIZE query uses this so
            ' that firmware without that request does not raise a message box.
            If ignore_stall And ResultError = USBIOCOM_ERR_CODES.USBIO_ERR_STALL_PID Then
            ElseIf ResultError <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                MsgBox(frmMain.USBDevice.ErrorText(ResultError), MsgBoxStyle.OkOnly)
            End If
            ' Every transfer path ends here, so the caller gets the raw driver code, including
            ' STALL.
            USB_VENDOR_REQUEST = ResultError

        End If

    End Function

    ''' <summary>
    ''' Runs one service request: it calls USB_VENDOR_REQUEST with the vendor request SD_SERVICE and
    ''' request_type as the value, then decodes the reply into module fields or frmMain controls.
    ''' req_dir selects read or write, and read-only codes ignore a write. Any exception is caught
    ''' and turned into USBIO_ERR_FAILED.
    ''' </summary>
    Function USB_SD_SERVICE_REQ(ByRef request_type As Integer, ByRef req_dir As Integer, ByRef value As Integer, ByVal Index As Integer) As USBIOCOM_ERR_CODES
        Dim error_ret As USBIOCOM_ERR_CODES
        Dim i, ii, l As Integer

        Try
            ' Unlike USB_VENDOR_REQUEST, this check fails without a message box: NOT_CONFIGURED
            ' before initialisation, DEVICE_NOT_FOUND when disconnected.
            If Device_Connected = USB_CONNECTION_STATUS.USB_Device_NOT_INITIALIZED Then
                Return USBIOCOM_ERR_CODES.USBIO_ERR_NOT_CONFIGURED
            ElseIf Device_Connected = USB_CONNECTION_STATUS.USB_Device_NOT_CONNECTED Then
                Return USBIOCOM_ERR_CODES.USBIO_ERR_DEVICE_NOT_FOUND
            End If

            ' Each Case checks the reply length before it decodes. A reply too short for the bytes
            ' it reads raises an index exception, which the Catch below turns into
            ' USBIO_ERR_FAILED.
            Select Case request_type

                Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_SERIENNUMMER
                    If req_dir = VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host Then
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0) '011,2mS
                        ' The serial number is accepted only as exactly 12 bytes. Any other length
                        ' leaves s_Serien_Nr and the text box unchanged.
                        If error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS And UBound(USB_Byte_Buffer) = 11 Then
                            For i = 0 To 11
                                ' Control bytes, including zero padding, become spaces, so Trim
                                ' removes trailing padding from the ASCII string.
                                If USB_Byte_Buffer(i) < 32 Then USB_Byte_Buffer(i) = 32
                            Next

                            s_Serien_Nr = Trim(System.Text.Encoding.ASCII.GetString(USB_Byte_Buffer))
                            frmMain.txtSerialNo.Text = s_Serien_Nr
                        End If
                    Else

                        ' Writing sends the ASCII bytes of txtSerialNo, padded with zeros to 12
                        ' bytes. For example, "A1" is sent as 0x41 0x31 followed by ten zero
                        ' bytes. Text longer than 12 bytes overruns the buffer and ends in the
                        ' Catch.
                        Dim a() As Byte = System.Text.Encoding.ASCII.GetBytes(frmMain.txtSerialNo.Text)

                        ' An empty text gives UBound(a) = -1, so the copy loop is skipped and all
                        ' 12 bytes are zero.
                        ReDim USB_Byte_Buffer(11)
                        For i = 0 To UBound(a)
                            USB_Byte_Buffer(i) = a(i)
                        Next
                        For i = UBound(a) + 1 To 11
                            USB_Byte_Buffer(i) = 0
                        Next
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Host_to_Device, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0)
                    End If

                Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_DEVICE_TYPE
                    If req_dir = VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host Then
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0) '011,2mS
                        ' Only a reply of exactly one byte is decoded. A device type of 2 or
                        ' higher leaves txtDeviceType unchanged.
                        If error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS And UBound(USB_Byte_Buffer) = 0 Then
                            If USB_Byte_Buffer(0) < 2 Then
                                Select Case USB_Byte_Buffer(0)
                                    Case 0
                                        frmMain.txtDeviceType.Text = "ISO T / NO POL / ABS"
                                    Case 1
                                        frmMain.txtDeviceType.Text = "ISO E / POL / PAP"
                                    Case Else
                                        frmMain.txtDeviceType.Text = b_HardwareVersion
                                End Select
                            End If
                        End If
                    Else
                        'Nur lesen
                    End If

                Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_HARDWARE_VERSION
                    If req_dir = VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host Then
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0) '011,2mS
                        ' Only the return code is checked, so after a successful read that
                        ' returned no data, byte 0 is whatever an earlier request left in the
                        ' shared buffer.
                        If error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                            b_HardwareVersion = USB_Byte_Buffer(0)
                            frmMain.txtHardwareVersion.Text = b_HardwareVersion
                        End If
                    Else
                        'Nur lesen

                    End If

                Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_FIRMWARE_VERSION
                    If req_dir = VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host Then
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0) '011,2mS
                        ' Byte 1 is the major part and byte 0 the minor part, padded to two
                        ' digits. For example, bytes {5, 3} display as "3.05" and set i_Firmware =
                        ' 3*100 + 5 = 305.
                        If error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS And UBound(USB_Byte_Buffer) >= 1 Then
                            Dim st As String
                            st = USB_Byte_Buffer(1)
                            st = st & "."
                            st = st & Format(USB_Byte_Buffer(0), "00")
                            i_Firmware_HB = USB_Byte_Buffer(1)
                            i_Firmware_LB = USB_Byte_Buffer(0)
                            ' The FLASH_SIZE case compares this combined number with 301, so the
                            ' firmware version has to be read before the flash size is queried.
                            i_Firmware = i_Firmware_HB * 100 + i_Firmware_LB
                            frmMain.txtFirmwareVersion.Text = st
                        End If
                    Else
                        'Nur lesen

                    End If

                Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_FIRMWARE_DATUM
                    If req_dir = VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host Then
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0) '011,2mS
                        ' The first two bytes are padded to two digits, and the third is added to
                        ' 2000 and padded to four digits. The three parts are joined with dots.
                        If error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS And UBound(USB_Byte_Buffer) >= 2 Then
                            Dim st As String
                            st = Format(USB_Byte_Buffer(0), "00") & "."
                            st = st & Format(USB_Byte_Buffer(1), "00") & "."
                            st = st & Format(2000 + USB_Byte_Buffer(2), "0000")
                            frmMain.txtFirmwareDate.Text = st
                        End If
                    Else
                        'Nur lesen
                    End If

                Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_FLASH_SIZE
                    ' Below firmware 301, or if i_Firmware has not been read yet (0), the device
                    ' is not asked and the size is set to 512.
                    If i_Firmware >= 301 Then
                        If req_dir = VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host Then
                            error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0, True)
                            ' A STALL is treated as success and leaves MpuFlashSize unchanged.
                            If error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_STALL_PID Then
                                error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS
                            ElseIf error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS And UBound(USB_Byte_Buffer) = 0 Then
                                MpuFlashSize = 128
                            ElseIf error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS And UBound(USB_Byte_Buffer) >= 1 Then
                                MpuFlashSize = USB_Byte_Buffer(0)
                                MpuFlashSize = MpuFlashSize + (256 * USB_Byte_Buffer(1))
                                If MpuFlashSize <> 384 Then
                                    MpuFlashSize = 512
                                End If
                            Else
                                MpuFlashSize = 512
                            End If
                        Else
                            'Nur lesen
                        End If
                    Else
                        MpuFlashSize = 512
                    End If
                Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_PROBE_AKTUELL
                    If req_dir = VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host Then
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0) '011,2mS
                        If error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                            ' Bytes 0 to 2 are read before any length check, so a reply shorter
                            ' than three bytes ends in the Catch.
                            Act_Mode = USB_Byte_Buffer(0)
                            Act_Color = USB_Byte_Buffer(1)
                            Act_Meastype = USB_Byte_Buffer(2)
                            ' A reply of 18 bytes or more holds four Singles at offsets 2, 6, 10
                            ' and 14, stored into Act_Density(0..3).
                            If UBound(USB_Byte_Buffer) > 16 Then
                                For i = 0 To 3
                                    Act_Density(i) = BitConverter.ToSingle(USB_Byte_Buffer, i * 4 + 2)
                                Next
                            ElseIf UBound(USB_Byte_Buffer) >= 5 Then
                                ' In modes 0 and 2 the value lands at the index given by the color
                                ' byte and the other three are cleared. For example, mode 0 with
                                ' color 2 gives {0, 0, d, 0}. Any other mode puts the value in
                                ' slot 3.
                                If Act_Mode = PROBE_AKTUELL.PROBE_AKTUELL_TRANSMISSION Or Act_Mode = PROBE_AKTUELL.PROBE_AKTUELL_REFLEKTION Then
                                    Dim d As Double = BitConverter.ToSingle(USB_Byte_Buffer, 2)
                                    For i = 0 To 3
                                        If i = Act_Color Then
                                            Act_Density(i) = d
                                        Else
                                            Act_Density(i) = 0
                                        End If
                                    Next
                                Else
                                    Dim d As Double = BitConverter.ToSingle(USB_Byte_Buffer, 2)
                                    Act_Density(0) = 0
                                    Act_Density(1) = 0
                                    Act_Density(2) = 0
                                    Act_Density(3) = d
                                End If
                            End If
                        End If
                    Else
                        'Nur lesen
                    End If
                Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_DENSITY_GRAPH
                    If req_dir = VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host Then
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0) '011,2mS
                        ' 31 values of two bytes need 62 bytes, so the reply must have UBound
                        ' above 60.
                        If error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS And UBound(USB_Byte_Buffer) > 60 Then
                            For i = 0 To 30
                                ' Each value is a signed little-endian 16-bit count scaled by
                                ' 1/10000. For example, a raw 12345 gives 1.2345.
                                Act_DensityGraph(i) = BitConverter.ToInt16(USB_Byte_Buffer, i * 2) / 10000
                            Next
                        End If
                    Else
                        'Nur lesen
                    End If
                Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_REMISSION
                    If req_dir = VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host Then
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0) '011,2mS
                        ' Remission uses unsigned 16-bit values with the same 1/10000 scale, but
                        ' the length is not checked here, so a reply under 62 bytes goes to the
                        ' Catch.
                        If error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                            For i = 0 To 30
                                Act_Remission(i) = BitConverter.ToUInt16(USB_Byte_Buffer, i * 2) / 10000
                            Next i
                        End If
                    Else
                        'Nur lesen
                    End If
                Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_Lab
                    If req_dir = VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host Then
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0) '011,2mS
                        If error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                            ' Three Singles at byte offsets 0, 4 and 8 make up the Lab triple.
                            For i = 0 To 2
                                Act_Lab(i) = BitConverter.ToSingle(USB_Byte_Buffer, i * 4)
                            Next i
                        End If
                    Else
                        'Nur lesen
                    End If
                Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_AD_VALUE
                    If req_dir = VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host Then
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, Index)
                        If error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                            ' The caller's Index is sent as the request index and also selects the
                            ' layout of the reply. Replies of 15 bytes or fewer are ignored.
                            If UBound(USB_Byte_Buffer) > 14 Then
                                'Offset wenn Struckt voll kommt  idx 1 von 0 2 von 14
                                If Index = 2 Then
                                    ' Index 2 expects three blocks of 14 bytes, each holding seven
                                    ' little-endian 16-bit values, which fill
                                    ' Act_AD_AllChannel(0..20). That needs 42 bytes; a reply of 16
                                    ' to 41 bytes ends in the Catch.
                                    For ii = 0 To 2
                                        For i = 0 To 6
                                            l = USB_Byte_Buffer(14 * ii + i * 2 + 1)
                                            l = l * 256
                                            l = l + USB_Byte_Buffer(14 * ii + i * 2)
                                            Act_AD_AllChannel(ii * 7 + i) = l
                                        Next
                                    Next
                                Else
                                    ' Any other Index reads eight 16-bit values, low byte first,
                                    ' from the first 16 bytes. For example, bytes {0x34, 0x12}
                                    ' give 0x1234 = 4660 in Act_AD(i).
                                    For i = 0 To 7
                                        l = USB_Byte_Buffer(i * 2 + 1)
                                        l = l * 256
                                        l = l + USB_Byte_Buffer(i * 2)
                                        Act_AD(i) = l
                                    Next
                                End If
                            End If
                        End If
                    Else
                        'Nur lesen

                    End If

                Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_BEEP_ENABLE
                    If req_dir = VENDOR_REQ_DIR.USBIOCOM_Dir_Host_to_Device Then
                        ' For writes the setting travels in Index. The data stage sends whatever
                        ' USB_Byte_Buffer already holds.
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Host_to_Device, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, Index)
                        If error_ret <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                            'Nur Fehlerbehandlung nötig da writeonly
                            MsgBox("Error USBIOCOM_Dir_Host_to_Device USB_SERVICE_REQUEST_BEEP_ENABLE")
                        End If
                    Else 'GET Beep Enable
                        ' The read direction sets one radio button from byte 0: zero means off,
                        ' and any other value means on.
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, Index) '011,2mS
                        If error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS And UBound(USB_Byte_Buffer) >= 0 Then
                            frmMain.rbBeepOff.Enabled = False
                            frmMain.rbBeepOn.Enabled = False
                            If USB_Byte_Buffer(0) = 0 Then
                                frmMain.rbBeepOff.Checked = True
                            Else
                                frmMain.rbBeepOn.Checked = True
                            End If
                            frmMain.rbBeepOff.Enabled = True
                            frmMain.rbBeepOn.Enabled = True
                        End If
                    End If


                Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_FIRMWAREUPDATE
                    If req_dir = VENDOR_REQ_DIR.USBIOCOM_Dir_Host_to_Device Then
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Host_to_Device, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, Index)
                        If error_ret <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                            'Nur Fehlerbehandlung nötig da writeonly
                            MsgBox("Error USBIOCOM_Dir_Host_to_Device USB_SERVICE_REQUEST_FIRMWAREUPDATE")
                        End If
                    Else
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, Index) '011,2mS
                        If error_ret <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                            MsgBox("Error USBIOCOM_Dir_Device_to_Host USB_SERVICE_REQUEST_FIRMWAREUPDATE")

                        End If
                    End If

                Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_INIT_EEPROM
                    If req_dir = VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host Then
                    Else
                        ' Clearing the EEPROM can take longer than the usual 3000 ms timeout, so
                        ' it runs with 8000 ms and a wait cursor.
                        frmMain.Cursor = Cursors.WaitCursor
                        ' Both this timeout and the cursor are set back to 3000 ms and the default
                        ' cursor, either after the request below or in the Catch if it throws.
                        frmMain.USBDevice.DeviceRequestTimeout = 8000
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Host_to_Device, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0)
                        If error_ret <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                            'Nur Fehlerbehandlung nötig da writeonly
                            MsgBox("Error USBIOCOM_Dir_Host_to_Device USB_SERVICE_REQUEST_INIT_EEPROM")
                        End If
                        frmMain.USBDevice.DeviceRequestTimeout = 3000
                        frmMain.Cursor = Cursors.Default
                    End If


                Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_COUNTER
                    If req_dir = VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host Then
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0) '011,2mS
                        ' A counter reply of exactly four bytes is decoded as a 32-bit integer.
                        If error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS And UBound(USB_Byte_Buffer) = 3 Then
                            Dim k As Integer
                            k = BitConverter.ToInt32(USB_Byte_Buffer, 0)
                        End If
                    Else
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Host_to_Device, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0)
                        If error_ret <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                            'Nur Fehlerbehandlung nötig da writeonly
                            MsgBox("Error USBIOCOM_Dir_Host_to_Device USB_SERVICE_REQUEST_COUNTER")
                        End If
                    End If

                Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_MESSMODE
                    If req_dir = VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host Then
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0) '011,2mS
                        ' MeasMode is updated only from a reply of exactly one byte.
                        If error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS And USB_Byte_Buffer.Length = 1 Then
                            MeasMode = USB_Byte_Buffer(0)
                        End If
                    End If


                Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_SLOPE_D
                    If req_dir = VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host Then
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0) '011,2mS
                        ' The D slopes arrive as 16 bytes: four Singles for C, M, Y and K at
                        ' offsets 0, 4, 8 and 12. Each one is stored on frmMain and shown with
                        ' three decimals.
                        If error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS And UBound(USB_Byte_Buffer) = 15 Then
                            Dim s As Single
                            s = BitConverter.ToSingle(USB_Byte_Buffer, 0)
                            frmMain.m_slopeC = s
                            frmMain.txtSlopeC.Text = Format(s, "0.000")
                            s = BitConverter.ToSingle(USB_Byte_Buffer, 4)
                            frmMain.m_slopeM = s
                            frmMain.txtSlopeM.Text = Format(s, "0.000")
                            s = BitConverter.ToSingle(USB_Byte_Buffer, 8)
                            frmMain.m_slopeY = s
                            frmMain.txtSlopeY.Text = Format(s, "0.000")
                            s = BitConverter.ToSingle(USB_Byte_Buffer, 12)
                            frmMain.m_slopeK = s
                            frmMain.txtSlopeK.Text = Format(s, "0.000")
                        Else
                            MsgBox("Error reading D Slope Values", MsgBoxStyle.Critical)
                            Return error_ret
                        End If
                    Else
                        ' A write always sends 1.0 for all four slopes, so this direction resets
                        ' them and ignores whatever the form holds.
                        ReDim USB_Byte_Buffer(15)
                        Dim b() As Byte = BitConverter.GetBytes(1.0F)
                        For ii = 0 To 3
                            For i = 0 To 3
                                USB_Byte_Buffer(i + (ii * 4)) = b(i)
                            Next
                        Next
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Host_to_Device, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0) '011,2mS
                        If error_ret <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                            MsgBox("Error reset SLope", MsgBoxStyle.Critical)
                            Return error_ret
                        End If
                    End If

                Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_SLOPE_T
                    If req_dir = VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host Then
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0) '011,2mS
                        If error_ret = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS And UBound(USB_Byte_Buffer) = 3 Then
                            Dim s As Single
                            s = BitConverter.ToSingle(USB_Byte_Buffer, 0)
                            frmMain.m_slopeT = s
                            frmMain.txtSlopeT.Text = Format(s, "0.000")
                        Else
                            MsgBox("Error reading T Slope Values", MsgBoxStyle.Critical)
                            Return error_ret
                        End If
                    Else
                        ' T slope works like D slope with a single Single: a 4-byte reply is read,
                        ' and a write sends 1.0.
                        ReDim USB_Byte_Buffer(3)
                        Dim b() As Byte = BitConverter.GetBytes(1.0F)
                        For i = 0 To 3
                            USB_Byte_Buffer(i) = b(i)
                        Next
                        error_ret = USB_VENDOR_REQUEST(VENDOR_REQ_DIR.USBIOCOM_Dir_Host_to_Device, SWITCHES_FLASH_VENDOR_REQUEST.USB_VENDOR_REQ_SD_SERVICE, request_type, 0) '011,2mS
                        If error_ret <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                            MsgBox("Error reset SLope", MsgBoxStyle.Critical)
                            Return error_ret
                        End If
                    End If

                ' An unhandled code only shows its hex value. No transfer is made, and error_ret
                ' keeps its default value.
                Case Else
                    MessageBox.Show("No handle available for USB Request No: " & Hex(request_type), "Error: Hex " & Hex(request_type), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Select
            ' Read-only codes called with the write direction, such as DEVICE_TYPE, fall through
            ' to here without any transfer.
            Return error_ret
        Catch ex As Exception
            ' After an exception the function returns USBIO_ERR_FAILED, so callers do not take the
            ' reply as read.
            MessageBox.Show(ex.Message, "Error USB_SD_SERVICE_REQ!", MessageBoxButtons.OK, MessageBoxIcon.Error)

            'Fehlerbehandlung aufrufen
            frmMain.USBDevice.DeviceRequestTimeout = 3000
            frmMain.Cursor = Cursors.Default
            Return USBIOCOM_ERR_CODES.USBIO_ERR_FAILED
        End Try
    End Function

    Sub USB_OPEN_DEVICE()
        ' This local shadows the module field, so the many status results of the setup calls stay
        ' inside this Sub.
        Dim Error_Status As USBIOCOM_ERR_CODES

        ' Device_Connected stays NOT_INITIALIZED unless every step below succeeds. Until then
        ' USB_SD_SERVICE_REQ returns early.
        Device_Connected = USB_CONNECTION_STATUS.USB_Device_NOT_INITIALIZED
        frmMain.USBDevice.OpenDevice(0, Error_Status) 'Open First USB Device
        frmMain.USBDevice.DeviceRequestTimeout = 3000
        If Error_Status = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then

            frmMain.sbStatus.Items("stConnectionStatus").Text = "DENS connected"
            frmMain.USBDevice.DeleteInterfaces()
            frmMain.USBDevice.UnconfigureDevice(Error_Status)
            ' The interface is added with the EP1 IN maximum transfer size before SetConfiguration
            ' applies it.
            frmMain.USBDevice.AddInterface(0, 0, USB_BUFFER_SIZE_EP1_IN, Error_Status)
            If Error_Status <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                MsgBox(frmMain.USBDevice.ErrorText(Error_Status))
            End If

            'Set Device configration, add interface and configurate the Pipe
            'We open a pipe to every endpoint in this example
            frmMain.USBDevice.SetConfiguration(0, Error_Status)
            ' If configuration fails, no pipes are bound and the state stays NOT_INITIALIZED, even
            ' though the status bar already says connected.
            If Error_Status <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                MsgBox(frmMain.USBDevice.ErrorText(Error_Status))
            Else

                'Init Endpoint 1 Out
                frmMain.USBPipe_EP1_OUT.OpenDevice(0, Error_Status)
                ' Each pipe object opens device 0 and binds to one endpoint address: 0x01 is bulk
                ' OUT, and 0x81 and 0x82 have the USB IN direction bit set.
                frmMain.USBPipe_EP1_OUT.Bind(&H1, Error_Status)

                'Init Endpoint 1 In
                frmMain.USBPipe_EP1_IN.OpenDevice(0, Error_Status)
                frmMain.USBPipe_EP1_IN.Bind(&H81, Error_Status)
                frmMain.USBPipe_EP1_IN.ResetPipe(Error_Status)
                ' -1 is True in VB, so short packets complete a read instead of failing it.
                frmMain.USBPipe_EP1_IN.ShortTransferOK = -1
                frmMain.USBPipe_EP1_IN.SetupPipeStatistics(1000, Error_Status)
                ' Continuous reading starts with five buffers of 64000 bytes on EP1 IN. The buffer
                ' count of 5 is passed for both count arguments.
                frmMain.USBPipe_EP1_IN.StartReading(USB_BUFFER_SIZE_EP1_IN, USB_BUFFER_ANZAHL_EP1_IN, USB_BUFFER_ANZAHL_EP1_IN, Error_Status)

                'Init Endpoint 2 Int In
                frmMain.USBPipe_EP2_INT_IN.OpenDevice(0, Error_Status)
                ' The interrupt pipe reads 64-byte buffers, five at a time.
                frmMain.USBPipe_EP2_INT_IN.Bind(&H82, Error_Status)
                frmMain.USBPipe_EP2_INT_IN.ResetPipe(Error_Status)
                frmMain.USBPipe_EP2_INT_IN.SetupPipeStatistics(1000, Error_Status)
                frmMain.USBPipe_EP2_INT_IN.ShortTransferOK = -1
                frmMain.USBPipe_EP2_INT_IN.StartReading(USB_BUFFER_SIZE_EP2_IN, USB_BUFFER_ANZAHL_EP2_IN, USB_BUFFER_ANZAHL_EP2_IN, Error_Status)

                ' Error_Status is overwritten by each call in turn, so this test only sees the
                ' result of the last StartReading.
                If Error_Status <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                    Exit Sub
                End If
                ' The state has to be CONNECTED before USB_GET_STATUS runs, because every service
                ' request checks it.
                Device_Connected = USB_CONNECTION_STATUS.USB_Device_CONNECTED
                ' Reads the device information once, straight after connecting, and then beeps
                ' however that read went.
                Error_Status = USB_GET_STATUS()
                Beep()
            End If
        Else
            frmMain.sbStatus.Items("stConnectionStatus").Text = "DENS not connected"
        End If
    End Sub

    Function USB_GET_STATUS() As USBIOCOM_ERR_CODES
        Dim ret As USBIOCOM_ERR_CODES
        ' When not initialised the function exits silently. When disconnected it shows a box and
        ' returns DEVICE_NOT_FOUND.
        If Device_Connected = USB_CONNECTION_STATUS.USB_Device_NOT_INITIALIZED Then
            Exit Function
        ElseIf Device_Connected = USB_CONNECTION_STATUS.USB_Device_NOT_CONNECTED Then
            MsgBox("Device not connected", MsgBoxStyle.Critical)
            Return USBIOCOM_ERR_CODES.USBIO_ERR_DEVICE_NOT_FOUND
        End If

        ' Seven reads run in a fixed order and stop at the first failure. The firmware version
        ' comes before anything that depends on i_Firmware. When every step succeeds, the function
        ' leaves by Exit Function, so it returns its default value.
        ret = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_DEVICE_TYPE, VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, 0, 0) 'Device type
        If ret <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then Exit Function

        ret = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_FIRMWARE_VERSION, VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, 0, 0) ' Firmware
        If ret <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then Exit Function

        ret = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_FIRMWARE_DATUM, VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, 0, 0)
        If ret <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then Exit Function

        ret = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_HARDWARE_VERSION, VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, 0, 0)
        If ret <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then Exit Function

        ret = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_SERIENNUMMER, VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, 0, 0) 'Seriennummer
        If ret <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then Exit Function

        ret = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_COUNTER, VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, 0, 0) 'Messzähler lesen
        If ret <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then Exit Function

        ret = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_BEEP_ENABLE, VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, 0, 0)
        If ret <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then Exit Function
    End Function

    ''' <summary>
    ''' Shows the sample read into Act_Density (request &amp;H6000) as the row of lstvDExportTest and
    ''' types it into the active application with the chosen separators. With the Advanced tab
    ''' shown, remission and Lab are read and shown as well.
    ''' </summary>
    Sub DIS_USB_DATA()
        Dim i As Integer
        Dim s_Werte(3) As String
        Dim s_Keys As String

        ' The four densities from the last PROBE_AKTUELL read are formatted with the chosen
        ' decimal separator.
        For i = 0 To 3
            s_Werte(i) = FORMAT_WERT(Act_Density(i))
        Next
        frmMain.lstvDExportTest.Items.Clear()
        frmMain.lstvDExportTest.Items.Add(New ListViewItem(s_Werte))

        ' SendKeys takes {TAB} and {ENTER} as key names. Every other character is typed as it is,
        ' apart from SendKeys' own special characters such as + ^ % ~ and parentheses, so the
        ' chosen separator must not be one of those.
        s_Keys = String.Join("{TAB}", s_Werte)
        If frmMain.m_cboMeasurementSep.SelectedItem.ToString() = "Next column" Then
            s_Keys = s_Keys & "{TAB}"
        Else
            s_Keys = s_Keys & "{ENTER}"
        End If
        ' The keys go to whichever window has the focus when this runs.
        SendKeys.Send(s_Keys)

        ' The extra reads run only while the Advanced tab page is part of the tab control, so they
        ' cost two transfers only when that page is shown.
        If frmMain.tabDensService.TabPages.Contains(frmMain.tabAdvanced) Then
            If USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_REMISSION, VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, 0, 0) = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                For i = 0 To 30
                    ' The chart's first series must already hold at least 31 points. Their Y
                    ' values are overwritten in place and the chart is redrawn.
                    frmMain.graDExportTest.Series(0).Points(i).YValues(0) = Act_Remission(i)
                Next
                frmMain.graDExportTest.Invalidate()
            End If
            If USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_Lab, VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, 0, 0) = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                frmMain.lstLabValues.Items.Clear()
                frmMain.lstLabValues.Items.Add(New ListViewItem(New String() {FORMAT_WERT(Act_Lab(0)), FORMAT_WERT(Act_Lab(1)), FORMAT_WERT(Act_Lab(2))}))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Two decimals with the separator chosen in m_cboDecimalSep, whatever the machine's culture.
    ''' </summary>
    Private Function FORMAT_WERT(ByVal wert As Double) As String
        ' Formatting with the invariant culture always gives "." as the separator, which is then
        ' swapped for the chosen one. For example, 1.234 becomes "1.23", then "1,23" when "," is
        ' selected, and -0.5 becomes "-0.50".
        Return wert.ToString("0.00", System.Globalization.CultureInfo.InvariantCulture).Replace(".", frmMain.m_cboDecimalSep.SelectedItem.ToString())
    End Function

End Module
