Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs frmMain as the program makes it (the My.Forms default instance, shown, so that Load runs)
''' against a device file of the stand-in USBIOCOMLib that the test writes, and answers the message
''' boxes and file dialogs that open meanwhile.
''' </summary>
Friend Module TestSupport

    Friend ReadOnly DeviceFile As String = Path.Combine(Path.GetTempPath(), "dens-tests", "device.txt")
    ''' <summary>The texts of the message boxes answered, in order.</summary>
    Friend Messages As New List(Of String)
    Friend Answer As DialogResult
    Friend ChosenFile As String

    Private CurrentForm As frmMain
    Private ReadOnly StandardDevice() As String = {
        "2000: 44 35 31 32 33 34 35 00 00 00 00 00",
        "2001: 00", "2002: 01", "2003: 05 03", "2004: 0F 06 12", "5006: E8 03 00 00", "4000: 00",
        "5100: 00 00 80 3F 00 00 80 3F 00 00 80 3F 00 00 80 3F", "5101: 00 00 80 3F", "2006: 00 02",
        "6000: 00 00 A4 70 9D 3F 66 66 86 3F 33 33 73 3F 29 5C CF 3F", "1500: 01"}

    Sub New()
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException)
        Directory.CreateDirectory(Path.GetDirectoryName(DeviceFile))
    End Sub

    ''' <summary>
    ''' Writes a DENS with serial number D512345, firmware 3.05 and all slopes 1. Each change
    ''' "CODE: bytes" replaces the reply to CODE, and "-CODE" takes it out.
    ''' </summary>
    Sub WriteDevice(ParamArray changes() As String)
        Dim lines As New List(Of String)(StandardDevice)
        For Each change As String In changes
            lines.RemoveAll(Function(line) line.StartsWith(change.TrimStart("-"c).Substring(0, 4)))
            If Not change.StartsWith("-") Then lines.Add(change)
        Next
        File.WriteAllLines(DeviceFile, lines)
    End Sub

    ''' <summary>The bytes of Singles as the device sends them, in hex.</summary>
    Function SingleBytes(ParamArray values() As Single) As String
        Return String.Join(" ", values.SelectMany(Function(value) BitConverter.GetBytes(value)).Select(Function(b) b.ToString("X2")))
    End Function

    Function LogLines() As String()
        If Not File.Exists(DeviceFile & ".log") Then Return New String() {}
        Return File.ReadAllLines(DeviceFile & ".log")
    End Function

    Sub ClearLog()
        File.Delete(DeviceFile & ".log")
    End Sub

    Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim timeout As Date = Now.AddSeconds(5)
        Do Until condition() OrElse Now > timeout
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return condition()
    End Function

    ''' <summary>
    ''' Starts frmMain on this thread as a fresh start of the program would, runs body with it and
    ''' closes it again.
    ''' </summary>
    Sub WithForm(ByVal body As Action(Of frmMain))
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Environment.SetEnvironmentVariable("USBIO_DEVICE", DeviceFile)
        Device_Connected = USB_CONNECTION_STATUS.USB_Device_NOT_INITIALIZED
        USB_Devices = 0
        s_Serien_Nr = Nothing
        i_Firmware = 0
        b_HardwareVersion = 0
        MpuFlashSize = 512
        Messages.Clear()
        Answer = DialogResult.OK
        ClearLog()
        Using dialogTimer As New Windows.Forms.Timer With {.Interval = 50}
            AddHandler dialogTimer.Tick, AddressOf AnswerDialogs
            dialogTimer.Start()
            CurrentForm = Global.DensService.My.MyProject.Forms.frmMain
            Try
                CurrentForm.Show()
                body(CurrentForm)
            Finally
                If Not CurrentForm.IsDisposed Then CurrentForm.Close()
            End Try
        End Using
    End Sub

    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If dialog.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(dialog.GetType().GetField("msgbox_text", Hidden).GetValue(dialog)))
                dialog.DialogResult = Answer
            ElseIf dialog.GetType().Name = "DialogForm" Then
                ' Types the file's name and clicks Open, as a user does.
                CType(GetType(FileDialog).GetField("fileNameComboBox", Hidden).GetValue(CurrentForm.cdl_DIALOGOpen), ComboBox).Text = ChosenFile
                CType(GetType(FileDialog).GetField("openSaveButton", Hidden).GetValue(CurrentForm.cdl_DIALOGOpen), Button).PerformClick()
            End If
        Next
    End Sub

End Module
