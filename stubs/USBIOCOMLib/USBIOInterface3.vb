' Stand-in for the USB driver's COM library (USBIOCOMLib) with the DENS device behind it; no USB
' device or driver is used. The device is a text file whose path is in the environment variable
' USBIO_DEVICE: while the file exists the device is plugged in, each line "CODE: B0 B1 ..." (hex,
' "#" starts a comment) is the reply to the device-to-host vendor request with setup value CODE,
' and every vendor request is appended to "<device file>.log". Rewriting the file while it exists
' is a new sample on the interrupt pipe (endpoint &H82).
Imports System.IO
Imports System.Threading

Namespace USBIOCOMLib

    Public Enum USBIOCOM_ERR_CODES
        USBIO_ERR_SUCCESS = 0
        USBIO_ERR_STALL_PID = 4
        USBIO_ERR_DEVICE_NOT_FOUND = 1000
        USBIO_ERR_NOT_CONFIGURED = 1001
        USBIO_ERR_FAILED = 1002
    End Enum

    Public Class USBIOInterface3

        Public Event PnPAddNotification(ByVal Obj As Object)
        Public Event PnPRemoveNotification(ByVal Obj As Object)
        Public Event ReadComplete(ByVal Obj As Object)

        Public Property DeviceRequestTimeout As Integer
        Public Property ShortTransferOK As Boolean

        ' The interrupt pipes that have started reading, which a new sample is reported to.
        Private Shared s_Readers As New List(Of USBIOInterface3)

        ' Events are raised through the context of the thread that made the object.
        Private ReadOnly m_Context As SynchronizationContext = SynchronizationContext.Current
        Private m_Endpoint As Integer
        Private m_Report() As Byte
        Private m_Watching As Boolean

        Private Shared Function DevicePath() As String
            Return Environment.GetEnvironmentVariable("USBIO_DEVICE")
        End Function

        Private Shared Function DeviceStatus() As Integer
            If String.IsNullOrEmpty(DevicePath()) OrElse Not File.Exists(DevicePath()) Then
                Return USBIOCOM_ERR_CODES.USBIO_ERR_DEVICE_NOT_FOUND
            End If
            Return USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS
        End Function

        Public Sub EnumerateDevices(ByVal Guid As String, ByRef NumberOfDevices As Integer)
            ' The Guid is ignored here: one device is counted whenever the device file exists,
            ' unlike USBIOCOMLib, which enumerates only the devices of that interface class.
            NumberOfDevices = If(DeviceStatus() = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS, 1, 0)
        End Sub

        Public Sub OpenDevice(ByVal DeviceNumber As Integer, ByRef Status As Integer)
            ' DeviceNumber is ignored, and the status only tells whether the device file exists,
            ' where the library opens the device with that number.
            Status = DeviceStatus()
        End Sub

        Public Sub CloseDevice()
            SyncLock s_Readers
                s_Readers.Remove(Me)
                m_Report = Nothing
            End SyncLock
        End Sub

        Public Sub DeleteInterfaces()
        End Sub

        Public Sub UnconfigureDevice(ByRef Status As Integer)
            Status = DeviceStatus()
        End Sub

        Public Sub AddInterface(ByVal InterfaceIndex As Integer, ByVal AlternateSettingIndex As Integer, ByVal MaximumTransferSize As Integer, ByRef Status As Integer)
            Status = DeviceStatus()
        End Sub

        Public Sub SetConfiguration(ByVal ConfigurationIndex As Integer, ByRef Status As Integer)
            Status = DeviceStatus()
        End Sub

        Public Sub Bind(ByVal EndpointAddress As Integer, ByRef Status As Integer)
            m_Endpoint = EndpointAddress
            Status = DeviceStatus()
        End Sub

        Public Sub ResetPipe(ByRef Status As Integer)
            Status = DeviceStatus()
        End Sub

        Public Sub SetupPipeStatistics(ByVal AveragingInterval As Integer, ByRef Status As Integer)
            Status = DeviceStatus()
        End Sub

        Public Sub StartReading(ByVal SizeOfBuffer As Integer, ByVal NumberOfBuffers As Integer, ByVal MaxErrorCount As Integer, ByRef Status As Integer)
            Status = DeviceStatus()
            ' Only a pipe bound to endpoint &H82 is fed samples, and the buffer size, buffer count
            ' and error limit are ignored, where the library uses them to set up its read buffers.
            If Status = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS And m_Endpoint = &H82 Then
                SyncLock s_Readers
                    If Not s_Readers.Contains(Me) Then s_Readers.Add(Me)
                End SyncLock
            End If
        End Sub

        ''' <summary>
        ''' Hands out the interrupt report of a new sample once, then 0 bytes.
        ''' </summary>
        Public Sub ReadData(ByVal Buffer As Array, ByRef ByteCount As Integer, ByRef Status As Integer)
            SyncLock s_Readers
                If m_Report Is Nothing Then
                    ByteCount = 0
                Else
                    ByteCount = Math.Min(ByteCount, m_Report.Length)
                    Array.Copy(m_Report, Buffer, ByteCount)
                    m_Report = Nothing
                End If
            End SyncLock
            Status = DeviceStatus()
        End Sub

        Public Sub ClassOrVendorOutRequest(ByVal Buffer As Array, ByVal Flags As Integer, ByVal Type As Integer, ByVal Recipient As Integer, ByVal RequestTypeReservedBits As Integer, ByVal Request As Integer, ByVal Value As Integer, ByVal Index As Integer, ByRef Status As Integer)
            Status = DeviceStatus()
            If Status = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then WriteLog("OUT", Request, Value, Index, CType(Buffer, Byte()))
        End Sub

        ''' <summary>
        ''' Copies at most ByteCount bytes of the device file's reply for Value and returns the count;
        ''' a value with no reply stalls.
        ''' </summary>
        Public Sub ClassOrVendorInRequest(ByVal Buffer As Array, ByRef ByteCount As Integer, ByVal Flags As Integer, ByVal Type As Integer, ByVal Recipient As Integer, ByVal RequestTypeReservedBits As Integer, ByVal Request As Integer, ByVal Value As Integer, ByVal Index As Integer, ByRef Status As Integer)
            Dim reply() As Byte = New Byte() {}
            Status = DeviceStatus()
            If Status = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS Then
                ' The reply is chosen by Value alone, and Request and Index only go to the log,
                ' whereas a real vendor request sends all three to the device.
                reply = FindReply(Value)
                If reply Is Nothing Then
                    Status = USBIOCOM_ERR_CODES.USBIO_ERR_STALL_PID
                    reply = New Byte() {}
                End If
                WriteLog("IN", Request, Value, Index, reply.Take(ByteCount).ToArray())
            End If
            ByteCount = Math.Min(ByteCount, reply.Length)
            Array.Copy(reply, Buffer, ByteCount)
        End Sub

        Public Function ErrorText(ByVal ErrorCode As Integer) As String
            Return "USBIO error " & CType(ErrorCode, USBIOCOM_ERR_CODES).ToString() & " (" & ErrorCode & ")"
        End Function

        Private Shared Function FindReply(ByVal Value As Integer) As Byte()
            For Each line As String In File.ReadAllLines(DevicePath())
                Dim parts() As String = line.Split("#"c)(0).Split(":"c)
                If parts.Length = 2 AndAlso Convert.ToInt32(parts(0).Trim(), 16) = Value Then
                    Return parts(1).Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries).Select(Function(b) Convert.ToByte(b, 16)).ToArray()
                End If
            Next
            Return Nothing
        End Function

        Private Shared Sub WriteLog(ByVal Direction As String, ByVal Request As Integer, ByVal Value As Integer, ByVal Index As Integer, ByVal Data() As Byte)
            Dim line As String = String.Format("{0} {1:X} {2:X} {3:X}", Direction, Request, Value, Index)
            For Each b As Byte In Data
                line &= " " & b.ToString("X2")
            Next
            File.AppendAllText(DevicePath() & ".log", line & Environment.NewLine)
        End Sub

        ''' <summary>
        ''' Checks the device file a few times a second: PnPAddNotification when it appears,
        ''' PnPRemoveNotification when it goes, and a new sample when it is rewritten.
        ''' </summary>
        Public Sub EnablePnPNotification(ByVal Guid As String, ByRef Status As Integer)
            Status = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS
            If m_Watching Then Exit Sub
            m_Watching = True
            Dim watcher As New Thread(AddressOf Watch)
            watcher.IsBackground = True
            watcher.Start()
        End Sub

        Public Sub DisablePnPNotification(ByVal Guid As String, ByRef Status As Integer)
            m_Watching = False
            Status = USBIOCOM_ERR_CODES.USBIO_ERR_SUCCESS
        End Sub

        Private Shared Function DeviceStamp() As String
            Try
                Return File.GetLastWriteTimeUtc(DevicePath()).Ticks & File.ReadAllText(DevicePath())
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Sub Watch()
            Dim stamp As String = DeviceStamp()
            Do
                Thread.Sleep(200)
                If Not m_Watching Then Exit Sub
                Dim newStamp As String = DeviceStamp()
                If newStamp IsNot Nothing And stamp Is Nothing Then
                    Raise(Me, "Add")
                ElseIf newStamp Is Nothing And stamp IsNot Nothing Then
                    Raise(Me, "Remove")
                ElseIf newStamp <> stamp Then
                    SyncLock s_Readers
                        For Each reader As USBIOInterface3 In s_Readers
                            ' Each new sample gives every reader the same fixed two-byte report,
                            ' whatever the file holds, instead of data read from the device.
                            reader.m_Report = New Byte() {&H0, &H60}
                            Raise(reader, "Read")
                        Next
                    End SyncLock
                End If
                stamp = newStamp
            Loop
        End Sub

        Private Shared Sub Raise(ByVal target As USBIOInterface3, ByVal notification As String)
            If target.m_Context Is Nothing Then
                target.RaiseNotification(notification)
            Else
                target.m_Context.Post(AddressOf target.RaiseNotification, notification)
            End If
        End Sub

        Private Sub RaiseNotification(ByVal notification As Object)
            Select Case notification
                Case "Add"
                    RaiseEvent PnPAddNotification(Me)
                Case "Remove"
                    RaiseEvent PnPRemoveNotification(Me)
                Case "Read"
                    RaiseEvent ReadComplete(Me)
            End Select
        End Sub

    End Class

End Namespace
