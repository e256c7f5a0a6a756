' Drives a USB measuring device through the USBIO COM interface: it opens the device at load,
' follows plug and unplug notifications, reacts to interrupt-pipe messages, reads and resets slope
' values, switches the beep and flashes firmware from a hex file or a packed .tsd archive. The
' handlers share module-level values such as Device_Connected, Error_Status, s_Serien_Nr,
' USB_Devices and MpuFlashSize with the USB helper routines they call. INIT_USB must run before
' Device_Connected is tested, and every handler that touches controls first moves itself onto the
' UI thread.
Imports USBIOCOMLib
Imports System.IO

Friend Class frmMain

#Region "Fields"
    ''' <summary>
    ''' Device-level handle used for enumeration, PnP notifications and error text; each endpoint
    ''' has its own USBIOInterface3 object and is closed separately.
    ''' </summary>
    Public WithEvents USBDevice As USBIOInterface3
    Public WithEvents USBPipe_EP1_OUT As USBIOInterface3
    Public WithEvents USBPipe_EP1_IN As USBIOInterface3
    Public WithEvents USBPipe_EP2_INT_IN As USBIOInterface3
    ''' <summary>
    ''' The slopes start at -1 so that txtSlope_TextChanged, which only shows slope controls for
    ''' values above zero and not equal to 1, keeps them hidden until real values are set.
    ''' </summary>
    Friend m_slopeC As Single = -1
    Friend m_slopeM As Single = -1
    Friend m_slopeY As Single = -1
    Friend m_slopeK As Single = -1
    Friend m_slopeT As Single = -1
#End Region

#Region "USBIO"
    ''' <summary>
    ''' Settings are saved before the handles are closed. SelectedItem is normally set because Load
    ''' falls back to index 0 when a stored separator is not in the list. PnP notification is
    ''' disabled for the same interface GUID that EnumerateDevices uses.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        My.Settings.DecimalSeparator = m_cboDecimalSep.SelectedItem.ToString()
        My.Settings.MeasurementSeparator = m_cboMeasurementSep.SelectedItem.ToString()
        My.Settings.Save()
        USBPipe_EP1_OUT.CloseDevice()
        USBPipe_EP1_IN.CloseDevice()
        USBPipe_EP2_INT_IN.CloseDevice()
        Dim Err_Code As Integer
        USBDevice.DisablePnPNotification("{AA2DC37B-7CA8-42cb-8470-C37162A5B0E1}", Err_Code)
        USBDevice.CloseDevice()
    End Sub

    Private Sub frmMAIN_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Text = Text & " " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version().ToString()
        m_cboDecimalSep.SelectedItem = My.Settings.DecimalSeparator
        m_cboMeasurementSep.SelectedItem = My.Settings.MeasurementSeparator

        ' A stored value that is not among the items leaves SelectedIndex at -1, so the first
        ' entry is chosen instead.
        If m_cboDecimalSep.SelectedIndex < 0 Then m_cboDecimalSep.SelectedIndex = 0
        If m_cboMeasurementSep.SelectedIndex < 0 Then m_cboMeasurementSep.SelectedIndex = 0

        ' The beep group, the update button and the slope read depend on INIT_USB reporting a
        ' connection. checkSerialNo runs in any case, so the advanced tab is removed when no
        ' matching device is present.
        INIT_USB()
        If Device_Connected > 0 Then
            m_grpBeep.Enabled = True
            cmdFirmwareUpdate.Enabled = True
            Call readSlopeFromDevice()
        End If
        checkSerialNo()
    End Sub

    Private Sub checkSerialNo()
        ' The advanced tab is shown only for these two serial numbers. The Contains check keeps
        ' repeated plug-in events from adding the page twice.
        If s_Serien_Nr = "B404031" Or s_Serien_Nr = "B403002" Then  ' Enable Colormetric
            If Not tabDensService.TabPages.Contains(tabAdvanced) Then
                tabDensService.TabPages.Add(tabAdvanced)
            End If
        Else
            tabDensService.TabPages.Remove(tabAdvanced)
        End If
    End Sub

    Private Sub USBDevice_PnPAddNotification(ByVal Obj As Object) Handles USBDevice.PnPAddNotification
        ' The COM notification can arrive off the UI thread, so the handler re-runs itself through
        ' Invoke and exits so that its body runs only once.
        If InvokeRequired Then
            Invoke(New PnPUSBDelegate(AddressOf USBDevice_PnPAddNotification), Obj)
            Exit Sub
        End If

        ' When devices were already counted, the device is opened directly; otherwise the
        ' interface GUID is enumerated first to refresh USB_Devices.
        If USB_Devices >= 1 Then
            USB_OPEN_DEVICE()
        Else
            USBDevice.EnumerateDevices("{AA2DC37B-7CA8-42cb-8470-C37162A5B0E1}", USB_Devices)
            USB_OPEN_DEVICE()
        End If

        checkSerialNo()
        readSlopeFromDevice()

        ' Error_Status is read after the open and the slope reads, so a failure reported there
        ' shows the driver's error text and leaves the controls disabled.
        If Error_Status <> USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then 'Usbio Error
            MsgBox(USBDevice.ErrorText(Error_Status))
        Else
            cmdFirmwareUpdate.Enabled = True
            m_grpBeep.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' One delegate serves both the add and the remove handler because their signatures match.
    ''' </summary>
    Private Delegate Sub PnPUSBDelegate(ByVal Obj As Object)


	Private Sub USBDevice_PnPRemoveNotification(ByVal Obj As Object) Handles USBDevice.PnPRemoveNotification
        ' Like the add notification, it can arrive off the UI thread.
        If InvokeRequired Then
            Invoke(New PnPUSBDelegate(AddressOf USBDevice_PnPRemoveNotification), Obj)
            Exit Sub
        End If
        ' The state is marked disconnected and the display is cleared before the device and all
        ' three pipes are closed.
        Device_Connected = USB_CONNECTION_STATUS.USB_Device_NOT_CONNECTED
        clearDisplay()
        sbStatus.Items("stConnectionStatus").Text = "DENS Not connected"
        USBDevice.CloseDevice()
        USBPipe_EP1_IN.CloseDevice()
        USBPipe_EP1_OUT.CloseDevice()
        USBPipe_EP2_INT_IN.CloseDevice()
    End Sub

    ''' <summary>
    ''' Reads the interrupt pipe as 16-bit little-endian ids; for example, bytes 5 and 1 give 5 +
    ''' 1*256 = 261. Any error raised by ReadData jumps to the end label and ends the handler
    ''' without a message.
    ''' </summary>
    Private Sub USBPipe_EP2_INT_IN_ReadComplete(ByVal Obj As Object) Handles USBPipe_EP2_INT_IN.ReadComplete
        Dim ActualComplete As USBIOCOMLib.USBIOCOM_ERR_CODES
        Dim i_msg As Array = Array.CreateInstance(GetType(Byte), USB_BUFFER_SIZE_EP2_IN)
        Dim i_size As Integer
        Dim u_id As Integer
        Dim i As Integer

        On Error GoTo NOMOREDATE
        i_size = USB_BUFFER_SIZE_EP2_IN
        USBPipe_EP2_INT_IN.ReadData(i_msg, i_size, ActualComplete)

        ' With 4 bytes read, i_size / 2 is 2, so ids are taken from bytes 0-1 and 2-3.
        For i = 0 To CInt(i_size / 2) - 1
            u_id = CInt(i_msg.GetValue(i * 2)) + CInt(i_msg.GetValue(i * 2 + 1)) * 256
            ' Status is passed ByRef so that a failed service request in the dispatcher can stop
            ' the remaining ids from being handled.
            Call Invoke_USBPipe_EP2_INT_IN_ReadComplete(ActualComplete, u_id)
            If ActualComplete <> USBIOCOMLib.USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                Exit Sub
            End If
        Next


        ' Drains any further pending data until a read returns zero bytes; these bytes are
        ' discarded.
        Do
            i_size = USB_BUFFER_SIZE_EP2_IN
            USBPipe_EP2_INT_IN.ReadData(i_msg, i_size, ActualComplete)
        Loop While i_size > 0

NOMOREDATE:

    End Sub

    ''' <summary>
    ''' Only the USB_SERVICE_REQUEST_PROBE_AKTUELL id is acted on and other ids are ignored. On
    ''' success the data is fetched, DIS_USB_DATA runs and i_Receive_Flg is set to 1.
    ''' </summary>
    Public Sub Invoke_USBPipe_EP2_INT_IN_ReadComplete(ByRef status As USBIOCOM_ERR_CODES, ByVal id As Integer)
		If (tabDensService.InvokeRequired) Then
            tabDensService.Invoke(New ReadCompleteDelegate(AddressOf Invoke_USBPipe_EP2_INT_IN_ReadComplete), status, id)
            Exit Sub
        End If

        Select Case id
            Case SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_PROBE_AKTUELL
                status = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_PROBE_AKTUELL, VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, 0, 0)
                If status = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                    DIS_USB_DATA()
                    i_Receive_Flg = 1
                End If
        End Select

    End Sub
    Private Delegate Sub ReadCompleteDelegate(ByRef status As USBIOCOM_ERR_CODES, ByVal id As Integer)

#End Region

#Region "Firmware Update"

    ''' <summary>
    ''' Setting ActionDZ runs the action, so ErrorCode is checked after each of the three steps:
    ''' open, read info for the entry named stringFile, then unzip into memory. The size starts at 1
    ''' and is set to the entry's uncompressed size zi_oSize before unzipping. On failure a warning
    ''' numbered 1 to 3 is shown and "" is returned.
    ''' </summary>
    Public Function GetUpdateFileString(ByVal zipFile As String, ByVal stringFile As String) As String

        Dim stringZip As CDUnZipNET
        stringZip = New CDUnZipNET()
        stringZip.ZIPFile = zipFile
        stringZip.Filespec = stringFile
        stringZip.UnZIPStringSize = 1
        stringZip.UnZIPStringSizeH = 0
        stringZip.UnZIPStringOffset = 0
        stringZip.UnZIPStringOffsetH = 0
        stringZip.DecryptFlag = True
        stringZip.DecryptCode = "YOUR_DECRYPT_CODE"
        stringZip.QuietFlag = True
        stringZip.ActionDZ = CDUnZipNET.DUZACTION.DUA_Open
        If stringZip.ErrorCode <> CDUnZipNET.ERRCODE.ERR_NONE Then
            Dim errText As String
            errText = "Error loading update file (1) :" + stringZip.ErrorCode.ToString
            MessageBox.Show(errText, "ZALTERIX DENS Connect", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return ""
        End If

        stringZip.ActionDZ = CDUnZipNET.DUZACTION.DUA_GetInfo
        If stringZip.ErrorCode <> CDUnZipNET.ERRCODE.ERR_NONE Then
            Dim errText As String
            errText = "Error loading update file (2) :" + stringZip.ErrorCode.ToString
            MessageBox.Show(errText, "ZALTERIX DENS Connect", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return ""
        End If
        stringZip.UnZIPStringSize = stringZip.zi_oSize
        stringZip.ActionDZ = CDUnZipNET.DUZACTION.DUA_Unzip2Mem
        If stringZip.ErrorCode <> CDUnZipNET.ERRCODE.ERR_NONE Then
            Dim errText As String
            errText = "Error loading update file (3) :" + stringZip.ErrorCode.ToString
            MessageBox.Show(errText, "ZALTERIX DENS Connect", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return ""
        End If

        Return stringZip.UnZIPString
    End Function

    ''' <summary>
    ''' Reads the D slopes and then the T slopes from the device, and checks the shared Error_Status
    ''' after each request.
    ''' </summary>
    Private Sub readSlopeFromDevice()
        Dim s_Status As USBIOCOMLib.USBIOCOM_ERR_CODES

        s_Status = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_SLOPE_D, VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, 0, 0)

        If Error_Status <> USBIOCOMLib.USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
            MsgBox("Error reading slope values", MsgBoxStyle.Critical)
        End If

        s_Status = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_SLOPE_T, VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, 0, 0)

        If Error_Status <> USBIOCOMLib.USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
            MsgBox("Error reading slope values", MsgBoxStyle.Critical)
        End If

    End Sub

    ''' <summary>
    ''' The button is disabled for the whole run so the update cannot start twice; the flash size is
    ''' queried first because it can refuse the update.
    ''' </summary>
    Private Sub cmdFirmwareUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFirmwareUpdate.Click
        Dim sFirmwareFile As String
        Dim s_Return As USBIOCOMLib.USBIOCOM_ERR_CODES
        Dim isFile As Boolean


        cmdFirmwareUpdate.Enabled = False
        cdl_DIALOGOpen.Filter = "Dens Firmware File|*.tsd; *.hex"

        s_Return = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_FLASH_SIZE, VENDOR_REQ_DIR.USBIOCOM_Dir_Device_to_Host, 0, 0)


        ' At a reported flash size of 128 the method exits before the re-enable at the end, so the
        ' button stays disabled.
        If MpuFlashSize = 128 Then
            MessageBox.Show("Update is not supported" + vbNewLine + " Please send the device to Zalterix GmbH", "Update", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmdFirmwareUpdate.Enabled = False
            Exit Sub
        End If

		If cdl_DIALOGOpen.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            sFirmwareFile = cdl_DIALOGOpen.FileName
            Me.Cursor = Cursors.WaitCursor
            sbProgressbar.Visible = True

            isFile = True
            ' Datei ist ZIP-File
            If Path.GetExtension(sFirmwareFile) = ".tsd" Then
                If b_HardwareVersion = 2 Then
                    sFirmwareFile = GetUpdateFileString(sFirmwareFile, "DENS_V2_384k.hex")
                Else
                    sFirmwareFile = GetUpdateFileString(sFirmwareFile, "Dens.hex")
                End If

                isFile = False
            End If

            ' Konverieren
			If CONVERT_HEX_BIN(sFirmwareFile, isFile) = 0 Then

				' File in Flash speichern
				Try
					' Runs only when CONVERT_HEX_BIN returns 0; an exception here is shown as a
					' failed update instead of ending the handler.
					UPDATE_FIRMWARE()
					MessageBox.Show("Firmware Update done", "Update", MessageBoxButtons.OK, MessageBoxIcon.Information)
				Catch ex As Exception
					MessageBox.Show("Error Updating Firmware!", "Update", MessageBoxButtons.OK, MessageBoxIcon.Error)
				End Try

			End If

            sbProgressbar.Visible = False
        End If

        Me.Cursor = Cursors.Default
        cmdFirmwareUpdate.Enabled = True

    End Sub

#End Region

#Region "Internal"

    ''' <summary>
    ''' Resets the device display after unplugging. Setting the slopes to 0 fails the visibility
    ''' test, so clearing non-empty text boxes hides the slope controls.
    ''' </summary>
    Private Sub clearDisplay()
        If Me.InvokeRequired Then
            Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf clearDisplay))
            Exit Sub
        End If

        tabDensService.TabPages.Remove(tabAdvanced)
        txtSerialNo.Text = ""
        txtFirmwareDate.Text = ""
        txtFirmwareVersion.Text = ""
        txtDeviceType.Text = ""
        txtHardwareVersion.Text = ""
        m_grpBeep.Enabled = False
        cmdFirmwareUpdate.Enabled = False
        m_grpBeep.Enabled = False
        m_slopeC = 0
        m_slopeK = 0
        m_slopeM = 0
        m_slopeY = 0
        m_slopeT = 0
        txtSlopeC.Text = ""
        txtSlopeM.Text = ""
        txtSlopeY.Text = ""
        txtSlopeK.Text = ""
        txtSlopeT.Text = ""
    End Sub

    ''' <summary>
    ''' Reads the fields, not the text, so they must be set before the text changes. For example, C
    ''' = 1.05 shows the slope controls, while all values at 1 or at most 0 hide them.
    ''' </summary>
    Private Sub txtSlope_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtSlopeC.TextChanged, txtSlopeK.TextChanged, txtSlopeM.TextChanged, txtSlopeY.TextChanged, txtSlopeT.TextChanged
        Dim bVisible As Boolean = False
        If (m_slopeC > 0 And m_slopeC <> 1) Or (m_slopeM > 0 And m_slopeM <> 1) Or (m_slopeY > 0 And m_slopeY <> 1) Or (m_slopeK > 0 And m_slopeK <> 1) Or (m_slopeT > 0 And m_slopeT <> 1) Then
            bVisible = True
        End If

        lblSlopeCMYK.Visible = bVisible
        txtSlopeC.Visible = bVisible
        txtSlopeM.Visible = bVisible
        txtSlopeY.Visible = bVisible
        txtSlopeK.Visible = bVisible
        lblC.Visible = bVisible
        lblM.Visible = bVisible
        lblY.Visible = bVisible
        lblK.Visible = bVisible
        lblSlopeT.Visible = bVisible
        txtSlopeT.Visible = bVisible
        btnResetSlope.Visible = bVisible
    End Sub

    ''' <summary>
    ''' Sends each slope request Host-to-Device with value 0, reports D and T failures separately,
    ''' and always reads the slopes again afterwards.
    ''' </summary>
    Private Sub btnResetSlope_Click(sender As System.Object, e As System.EventArgs) Handles btnResetSlope.Click

        If MessageBox.Show("Are you sure?", "Reset slope values", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Exit Sub

        Dim s_Status As USBIOCOMLib.USBIOCOM_ERR_CODES

        ' After the reset the slopes are read again.
        s_Status = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_SLOPE_D, VENDOR_REQ_DIR.USBIOCOM_Dir_Host_to_Device, 0, 0)

        If s_Status <> USBIOCOMLib.USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
            MsgBox("Error Reset D Slope-Values", MsgBoxStyle.Critical)
        End If

        s_Status = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_SLOPE_T, VENDOR_REQ_DIR.USBIOCOM_Dir_Host_to_Device, 0, 0)

        If s_Status <> USBIOCOMLib.USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
            MsgBox("Error Reset T Slope-Values", MsgBoxStyle.Critical)
        End If

        Call readSlopeFromDevice()
    End Sub
    Private Sub rbBeepOn_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbBeepOn.CheckedChanged
        Dim s_Status As USBIOCOMLib.USBIOCOM_ERR_CODES

        ' The last argument 1 asks the device to enable the beep; rbBeepOff sends 0 with the same
        ' request.
        s_Status = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_BEEP_ENABLE, VENDOR_REQ_DIR.USBIOCOM_Dir_Host_to_Device, 0, 1)

        If s_Status <> USBIOCOMLib.USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
            MsgBox("Error Sending Beep On", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub rbBeepOff_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbBeepOff.CheckedChanged
        Dim s_Status As USBIOCOMLib.USBIOCOM_ERR_CODES

        s_Status = USB_SD_SERVICE_REQ(SWITCHES_USB_SERVICE_REQUEST.USB_SERVICE_REQUEST_BEEP_ENABLE, VENDOR_REQ_DIR.USBIOCOM_Dir_Host_to_Device, 0, 0)

        If s_Status <> USBIOCOMLib.USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
            MsgBox("Error Sending Beep Off", MsgBoxStyle.Critical)
        End If
    End Sub
#End Region

End Class
