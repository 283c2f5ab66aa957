''' <summary>
''' Start-up window. Lists the serial ports, finds the devices on the chosen port at each baud
''' rate, and opens the main window on the device the user picks. The main window's "Return to
''' Start-up Window" buttons come back here.
''' </summary>
Public Class frmDetectDevices

    Private comPort As DQSerialIO = New DQSerialIO()        'used only for the search
    Private db As DeviceDatabase = DeviceDatabase.Instance
    Private device As SelectedDevice = SelectedDevice.Instance
    Private databaseFilename As String

    Private Sub frmDetectDevices_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim savedPort As String

        ' The error log and the device database must exist before anything else runs.
        CreateDQIDataFolderIfNonexistent()
        databaseFilename = DatabasePath()
        db.CreateDatabaseIfNonexistent(databaseFilename)

        cboPorts.Items.Clear()
        For Each portName As String In comPort.AvailableCOMPorts()
            cboPorts.Items.Add(portName)
        Next

        ' The port of the device used last is chosen again.
        savedPort = "COM" & GetSetting("DQI3", "SelectedDevice", "COMPort", "")
        If cboPorts.Items.Contains(savedPort) Then
            cboPorts.SelectedItem = savedPort
        ElseIf cboPorts.Items.Count > 0 Then
            cboPorts.SelectedIndex = 0
        Else
            lblStatus.Text = "No serial port found."
        End If
    End Sub

    Private Sub btnFind_Click(sender As Object, e As EventArgs) Handles btnFind.Click
        If cboPorts.SelectedItem Is Nothing Then Exit Sub

        btnFind.Enabled = False
        btnOpen.Enabled = False
        btnStop.Enabled = True
        FindDevicesOnPort(CInt(cboPorts.SelectedItem.ToString().Substring(3)))
        btnStop.Enabled = False
        btnFind.Enabled = True
        btnOpen.Enabled = lvDevices.SelectedItems.Count > 0
    End Sub

    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
        comPort.AbortFindDevices()
    End Sub

    ''' <summary>
    ''' Searches the port at each baud rate and lists each device that answers with its model,
    ''' serial number, firmware version, type (from the database, by firmware version) and baud
    ''' rate. Returns False when no device answers.
    ''' </summary>
    Public Function FindDevicesOnPort(ByVal portNum As Integer) As Boolean
        Dim found() As String
        Dim firmware, deviceType As String

        lvDevices.Items.Clear()
        comPort.PortNum = portNum
        If comPort.Success Then comPort.MaxDevicesInSerialLoop = CInt(nudMaxDevices.Value)
        If Not comPort.Success Then
            lblStatus.Text = comPort.SerialErrorMessage
            Return False
        End If
        comPort.FindDevicesStatusControl = lblStatus

        found = comPort.FindDevices()
        If found(0) Is Nothing Then
            lblStatus.Text = If(comPort.SerialErrorMessage <> "", comPort.SerialErrorMessage, "No device found on COM" & portNum & ".")
            Return False
        End If

        ' FindDevices closes the port and restores the old rate; the devices answer at the rate found.
        comPort.Baud = CInt(found(0))
        comPort.NumRetries = 2
        comPort.OpenPort()
        For i As Integer = 1 To found.GetUpperBound(0)
            comPort.DevID = found(i)
            firmware = comPort.GetParameter("VR").Trim()
            deviceType = DEV_OTHER
            If firmware <> "" AndAlso Not db.GetDeviceType(firmware, databaseFilename, deviceType) Then deviceType = DEV_OTHER

            With lvDevices.Items.Add(found(i))
                .SubItems.Add(comPort.GetParameter("MN").Trim())
                .SubItems.Add(comPort.GetParameter("SN").Trim())
                .SubItems.Add(firmware)
                .SubItems.Add(deviceType)
                .SubItems.Add(found(0))
                .Tag = DeviceAnswersIQ()
            End With
        Next
        comPort.ClosePort()

        lblStatus.Text = lvDevices.Items.Count & " device(s) found on COM" & portNum & " at " & found(0) & " baud."
        lvDevices.Items(0).Selected = True
        Return True
    End Function

    ''' <summary>
    ''' Devices with IQ support answer IQD with their parameters, ending with "*END". Others pass
    ''' the command on round the loop, so it comes back as it was sent.
    ''' </summary>
    Private Function DeviceAnswersIQ() As Boolean
        Dim reply As String = ""
        Dim timeout As Long = DateTime.Now.AddSeconds(2).Ticks

        comPort.SendSimpleCommand("IQD")
        Do While DateTime.Now.Ticks < timeout
            While comPort.BytesToRead() > 0
                reply &= Chr(comPort.ReadChar())
            End While
            If reply.EndsWith("*END" & vbCrLf) Then Return True
            If reply.Contains("*" & comPort.DevID & "00IQD" & vbCrLf) Then Return False
            TNPUtil.Sleep(10)
            TNPUtil.DoEvents()
        Loop
        Return False
    End Function

    Private Sub lvDevices_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvDevices.SelectedIndexChanged
        btnOpen.Enabled = btnFind.Enabled And lvDevices.SelectedItems.Count > 0
    End Sub

    Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click, lvDevices.DoubleClick
        If lvDevices.SelectedItems.Count = 0 Or Not btnFind.Enabled Then Exit Sub

        With lvDevices.SelectedItems(0)
            device.COMPort = comPort.PortNum
            device.DeviceID = .Text
            device.ModelNumber = .SubItems(1).Text
            device.SerialNumber = .SubItems(2).Text
            device.FirmwareVersion = .SubItems(3).Text
            device.DeviceType = .SubItems(4).Text
            device.BaudRate = CInt(.SubItems(5).Text)
            device.IQSupported = CBool(.Tag)
        End With
        SaveSelectedDeviceInfoToRegistry()

        frmMain.Show()
        Hide()
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Close()
    End Sub

    ''' <summary>
    ''' Keeps the selected device, so the next start offers its port again.
    ''' </summary>
    Public Sub SaveSelectedDeviceInfoToRegistry()
        SaveSetting("DQI3", "SelectedDevice", "COMPort", device.COMPort.ToString)
        SaveSetting("DQI3", "SelectedDevice", "BaudRate", device.BaudRate.ToString)
        SaveSetting("DQI3", "SelectedDevice", "DeviceID", device.DeviceID)
        SaveSetting("DQI3", "SelectedDevice", "DeviceType", device.DeviceType)
        SaveSetting("DQI3", "SelectedDevice", "SerialNumber", device.SerialNumber)
        SaveSetting("DQI3", "SelectedDevice", "FirmwareVersion", device.FirmwareVersion)
        SaveSetting("DQI3", "SelectedDevice", "ModelNumber", device.ModelNumber)
        SaveSetting("DQI3", "SelectedDevice", "IQSupported", device.IQSupported.ToString)
    End Sub

End Class
