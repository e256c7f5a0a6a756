Imports System.Threading

''' <summary>
''' Tests that open the form against the device file read by the USBIOInterface3 driver class:
''' WriteDevice sets the replies before or while the form runs, deleting DeviceFile unplugs the
''' device, and the vendor requests the form sends are checked through LogLines.
''' </summary>
Public Class DeviceTests

    ''' <summary>
    ''' Reply line for setup value &amp;H2000 in the device file's "CODE: bytes" format, 12 bytes
    ''' long; unlike the default device, it is expected to make the form show the Advanced tab.
    ''' </summary>
    Private Const Colorimetric As String = "2000: 42 34 30 34 30 33 31 00 00 00 00 00"

    <Fact>
    Public Sub PlugInWhileRunningReadsTheDevice()
        ' The form has to open with no device, so that the later write is seen by the driver's
        ' watcher as a plug-in (an Add notification) and not as a new sample.
        File.Delete(DeviceFile)
        WithForm(Sub(form)
                     WriteDevice(Colorimetric)
                     ' Notifications come from the watcher thread, which checks every 200 ms, so
                     ' the state is polled through WaitFor instead of being checked at once.
                     Assert.True(WaitFor(Function() form.stConnectionStatus.Text = "DENS connected"))
                     Assert.Equal("B404031", form.txtSerialNo.Text)
                     Assert.Equal("3.05", form.txtFirmwareVersion.Text)
                     Assert.True(form.cmdFirmwareUpdate.Enabled)
                     Assert.True(form.m_grpBeep.Enabled)
                     Assert.Contains(form.tabAdvanced, form.tabDensService.TabPages.Cast(Of TabPage)())

                     ' Another device plugged in hides the Advanced tab again.
                     File.Delete(DeviceFile)
                     ' The disconnect must be seen before writing again: a rewrite while the file
                     ' still exists would be reported as a new sample, not as another device.
                     Assert.True(WaitFor(Function() form.stConnectionStatus.Text = "DENS Not connected"))
                     WriteDevice()
                     ' The device written with no extra lines is expected to report serial D512345
                     ' and, without the Colorimetric reply, to show no Advanced tab.
                     Assert.True(WaitFor(Function() form.txtSerialNo.Text = "D512345"))
                     Assert.DoesNotContain(form.tabAdvanced, form.tabDensService.TabPages.Cast(Of TabPage)())
                     ' No message may be recorded during the plug-in, the unplug or the second
                     ' plug-in.
                     Assert.Empty(Messages)
                 End Sub)
    End Sub

    <Fact>
    Public Sub UnplugClearsTheDisplay()
        ' The device is present before the form opens, so only the removal path runs inside the
        ' test.
        WriteDevice()
        WithForm(Sub(form)
                     File.Delete(DeviceFile)
                     Assert.True(WaitFor(Function() form.stConnectionStatus.Text = "DENS Not connected"))
                     ' Every box filled on connecting is expected to be emptied on removal, and
                     ' the firmware and beep controls disabled.
                     Assert.Equal("", form.txtSerialNo.Text)
                     Assert.Equal("", form.txtFirmwareVersion.Text)
                     Assert.Equal("", form.txtDeviceType.Text)
                     Assert.False(form.cmdFirmwareUpdate.Enabled)
                     Assert.False(form.m_grpBeep.Enabled)
                 End Sub)
    End Sub

    <Fact>
    Public Sub UnplugNotifiedFromTheDriversThreadUpdatesTheWindowOnItsOwnThread()
        WriteDevice()
        WithForm(Sub(form)
                     ' A driver made where there is no SynchronizationContext raises its
                     ' notifications from its own thread, as the USB driver does.
                     Const Guid As String = "{AA2DC37B-7CA8-42cb-8470-C37162A5B0E1}"
                     Dim status As Integer
                     ' The form's current driver stops its watcher at its next 200 ms check, so
                     ' that only the replacement below reports the unplug.
                     form.USBDevice.DisablePnPNotification(Guid, status)
                     Dim context As SynchronizationContext = SynchronizationContext.Current
                     ' The driver class captures SynchronizationContext.Current in a field
                     ' initializer, so clearing it around the constructor leaves the new object
                     ' with no context, and its Raise then calls the handlers directly on the
                     ' watcher thread.
                     SynchronizationContext.SetSynchronizationContext(Nothing)
                     form.USBDevice = New USBIOCOMLib.USBIOInterface3()
                     ' Restoring the context straight after leaves the test thread's context as it
                     ' was for the rest of the test.
                     SynchronizationContext.SetSynchronizationContext(context)
                     form.USBDevice.EnablePnPNotification(Guid, status)
                     Dim statusThreads As New List(Of Integer)
                     ' TextChanged fires on whichever thread sets the text, so the recorded ids
                     ' show where the form applied the status.
                     AddHandler form.stConnectionStatus.TextChanged, Sub() statusThreads.Add(Thread.CurrentThread.ManagedThreadId)
                     File.Delete(DeviceFile)
                     Assert.True(WaitFor(Function() form.stConnectionStatus.Text = "DENS Not connected"))
                     ' Exactly one change is expected, made on the test thread that owns the form,
                     ' so the form has to move the driver's notification onto its own thread.
                     Assert.Equal({Thread.CurrentThread.ManagedThreadId}, statusThreads)
                     Assert.Equal("", form.txtSerialNo.Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub BeepChoiceIsSentToTheDevice()
        ' The reply for &H4000 starts the form with the beep off.
        WriteDevice("4000: 00")
        WithForm(Sub(form)
                     Assert.True(form.rbBeepOff.Checked)
                     form.rbBeepOn.PerformClick()
                     ' The log line holds direction, request, setup value and index in hex, so the
                     ' beep choice is expected in the index: 1 for on, 0 for off.
                     Assert.Equal("OUT 40 4000 1", LastRequest("OUT 40 4000"))
                     form.rbBeepOff.PerformClick()
                     Assert.Equal("OUT 40 4000 0", LastRequest("OUT 40 4000"))
                 End Sub)
    End Sub

    Private Shared Function LastRequest(ByVal prefix As String) As String
        ' Takes the newest log line with the prefix and keeps its first four fields, dropping any
        ' data bytes; Last throws InvalidOperationException when no line matches.
        Return String.Join(" ", LogLines().Last(Function(line) line.StartsWith(prefix)).Split(" "c).Take(4))
    End Function

    <Fact>
    Public Sub SlopesShowOnlyWhenOneIsNotOne()
        ' Four 4-byte values for setup value &H5100; with this reply the test expects C shown as
        ' 0.980, T as 1.000 and the reset button visible.
        WriteDevice("5100: 48 E1 7A 3F 00 00 80 3F 00 00 80 3F 00 00 80 3F")
        WithForm(Sub(form)
                     Assert.Equal("0.980", form.txtSlopeC.Text)
                     Assert.Equal("1.000", form.txtSlopeT.Text)
                     Assert.True(form.btnResetSlope.Visible)
                 End Sub)
        ' The default device's slopes are all expected at 1.000, so the reset button stays hidden.
        WriteDevice()
        WithForm(Sub(form)
                     Assert.Equal("1.000", form.txtSlopeC.Text)
                     Assert.False(form.btnResetSlope.Visible)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ResetSlopeWritesOnesAndReadsAgainWhenConfirmed()
        ' Only the &H5101 reply differs from the default device; the driver class never stores OUT
        ' data, so the read-back after the reset still returns this reply.
        WriteDevice("5101: 00 00 00 3F")
        WithForm(Sub(form)
                     ClearLog()
                     ' Answer is what the message box returns; with No, nothing may be sent or
                     ' read.
                     Answer = DialogResult.No
                     form.btnResetSlope.PerformClick()
                     Assert.Empty(LogLines())

                     Answer = DialogResult.Yes
                     form.btnResetSlope.PerformClick()
                     ' Expected order: four ones written to &H5100, one to &H5101, then both read
                     ' back, each line carrying the bytes sent or received.
                     Assert.Equal({"OUT 40 5100 0" & String.Concat(Enumerable.Repeat(" 00 00 80 3F", 4)),
                                   "OUT 40 5101 0 00 00 80 3F",
                                   "IN 40 5100 0" & String.Concat(Enumerable.Repeat(" 00 00 80 3F", 4)),
                                   "IN 40 5101 0 00 00 00 3F"}, LogLines())
                     ' The question is asked on both clicks, the declined one included.
                     Assert.Equal({"Are you sure?", "Are you sure?"}, Messages)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ExportSettingsAreKeptToTheNextStart()
        WriteDevice()
        WithForm(Sub(form)
                     form.m_cboDecimalSep.SelectedItem = ","
                     form.m_cboMeasurementSep.SelectedItem = "Next column"
                 End Sub)
        ' Reload drops the in-memory settings and reads the saved ones, so the next form sees the
        ' choices only if the first form saved them.
        Global.DensService.My.MySettings.Default.Reload()
        WithForm(Sub(form)
                     Assert.Equal(",", form.m_cboDecimalSep.SelectedItem)
                     Assert.Equal("Next column", form.m_cboMeasurementSep.SelectedItem)
                 End Sub)

        ' With these stored values the form is expected to start on "." and "Next row" instead.
        Global.DensService.My.MySettings.Default.DecimalSeparator = ";"
        Global.DensService.My.MySettings.Default.MeasurementSeparator = "Next page"
        WithForm(Sub(form)
                     Assert.Equal(".", form.m_cboDecimalSep.SelectedItem)
                     Assert.Equal("Next row", form.m_cboMeasurementSep.SelectedItem)
                 End Sub)
    End Sub

    <Fact>
    Public Sub CloseWithAndWithoutDeviceRaisesNoError()
        ' Each pass opens a new form, first with a device present and then with the device file
        ' deleted; both closes must dispose the form without any message.
        For Each plugged As Boolean In {True, False}
            If plugged Then WriteDevice() Else File.Delete(DeviceFile)
            WithForm(Sub(form)
                         form.Close()
                         Assert.True(form.IsDisposed)
                         Assert.Empty(Messages)
                     End Sub)
        Next
    End Sub

    <Fact>
    Public Sub WrongReplyLengthsLeaveTheBoxesAsTheyWere()
        ' The &H2000 reply is 11 bytes here, one fewer than Colorimetric's 12, and the &H2001
        ' reply is one byte; the serial and device type boxes are expected to stay empty while the
        ' firmware version still fills from its own reply.
        WriteDevice("2000: 44 35 31 32 33 34 35 00 00 00 00", "2001: 02")
        WithForm(Sub(form)
                     Assert.Equal("", form.txtSerialNo.Text)
                     Assert.Equal("", form.txtDeviceType.Text)
                     Assert.Equal("3.05", form.txtFirmwareVersion.Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub StalledRequestShowsTheDriversErrorText()
        ' The request for setup value &H2003 is expected to find no reply in the device file,
        ' which the driver class answers with USBIO_ERR_STALL_PID, so the first message must be
        ' ErrorText for that code.
        WriteDevice("-2003")
        WithForm(Sub(form)
                     Assert.Equal(form.USBDevice.ErrorText(USBIOCOMLib.USBIOCOM_ERR_CODES.USBIO_ERR_STALL_PID), Messages.First())
                     ' The status read stops at the first error.
                     Assert.DoesNotContain(LogLines(), Function(line) line.StartsWith("IN 40 2004"))
                 End Sub)
    End Sub

    <Fact>
    Public Sub ServiceRequestSendsNothingUnlessConnected()
        WriteDevice()
        WithForm(Sub(form)
                     ' Clearing the log first leaves only the requests made by USB_SD_SERVICE_REQ
                     ' below.
                     ClearLog()
                     Device_Connected = USB_CONNECTION_STATUS.USB_Device_NOT_INITIALIZED
                     ' The result follows Device_Connected even though the device file exists: not
                     ' initialized gives USBIO_ERR_NOT_CONFIGURED, not connected gives
                     ' USBIO_ERR_DEVICE_NOT_FOUND, and neither sends a request or shows a message.
                     Assert.Equal(USBIOCOMLib.USBIOCOM_ERR_CODES.USBIO_ERR_NOT_CONFIGURED, USB_SD_SERVICE_REQ(&H2000, 1, 0, 0))
                     Device_Connected = USB_CONNECTION_STATUS.USB_Device_NOT_CONNECTED
                     Assert.Equal(USBIOCOMLib.USBIOCOM_ERR_CODES.USBIO_ERR_DEVICE_NOT_FOUND, USB_SD_SERVICE_REQ(&H2000, 1, 0, 0))
                     Assert.Empty(LogLines())
                     Assert.Empty(Messages)
                 End Sub)
    End Sub

End Class
