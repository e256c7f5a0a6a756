''' <summary>
''' Checks what frmMain shows right after a fresh start: once with no device file, and once with the
''' standard device that WriteDevice writes. Each test runs its asserts inside WithForm, which shows
''' the form so Load runs and closes it afterwards.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartWithoutDeviceShowsNotConnected()
        ' With the device file gone, the form must start with nothing connected. File.Delete does
        ' not throw when the file is already missing.
        File.Delete(DeviceFile)
        WithForm(Sub(form)
                     Assert.StartsWith("DENS Connect ", form.Text)
                     Assert.Equal("DENS not connected", form.stConnectionStatus.Text)
                     Assert.False(form.cmdFirmwareUpdate.Enabled)
                     Assert.False(form.m_grpBeep.Enabled)
                 End Sub)
    End Sub

    <Fact>
    Public Sub StartWithDeviceShowsItsData()
        WriteDevice()
        WithForm(Sub(form)
                     Assert.Equal("DENS connected", form.stConnectionStatus.Text)
                     Assert.Equal("D512345", form.txtSerialNo.Text)
                     Assert.Equal("3.05", form.txtFirmwareVersion.Text)
                     Assert.Equal("15.06.2018", form.txtFirmwareDate.Text)
                     Assert.Equal("ISO T / NO POL / ABS", form.txtDeviceType.Text)
                     Assert.Equal("1", form.txtHardwareVersion.Text)
                     Assert.True(form.cmdFirmwareUpdate.Enabled)
                     Assert.True(form.m_grpBeep.Enabled)
                     ' AnswerDialogs records the text of every message box it answers, so an empty
                     ' list means the start opened no message box.
                     Assert.Empty(Messages)
                 End Sub)
    End Sub

End Class
