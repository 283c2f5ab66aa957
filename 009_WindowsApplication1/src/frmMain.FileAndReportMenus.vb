' Menu handlers on the main form that configure the connected device from a saved setup file, show
' the configuration report dialog, and save an IF diagnostic report read from the device. Setup
' reads the chosen file twice. The first pass collects UN, PR, TR, PI, TI, BL and BR and checks
' SN. The device is then written UN, PR, TR, PI and TI in that fixed order, the second pass writes
' every remaining parameter, and baud and broadcast settings are applied last. All handlers share
' the form's comPort and device objects, while configUnderway and the disabled MenuStrip1 mark a
' setup in progress and are restored on every exit path. Folder choices are loaded from, and saved
' back to, the registry through GetFilePathsFromRegistry and SaveFilePathsToRegistry.
Imports System
Imports System.IO
Imports System.IO.Ports
Imports Microsoft
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports Microsoft.Win32


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any exception thrown inside the Try, including a malformed line or a non-numeric BR, ends in
    ''' the Catch below, which resets the menu and flag and refreshes the tree. Device write
    ''' failures, by contrast, are only reported, and the sequence carries on with the next
    ''' parameter.
    ''' </summary>
    Private Sub SetUpDeviceFromFileToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SetUpDeviceFromFileToolStripMenuItem.Click
        Dim defaultBL As String = ""
        Dim defaultBR As String = ""
        Dim parameterName As String
        Dim setParameters() As String
        Dim selectedFilename As String
        Dim i As Integer
        Dim setupFile As OpenFileDialog
        Dim sString As String
        Dim PI As String = ""
        Dim PR As String = ""
        Dim setupLine As String
        Dim response As String
        Dim setupFiles As StreamReader
        Dim setupFTools As StreamReader
        Dim TI As String = ""
        Dim TR As String = ""
        Dim UN As String = ""
        Dim value As String
        Try

            ' Disabling the menu stops another command from being started while parameters are
            ' being written to the device one by one.
            MenuStrip1.Enabled = False
            configUnderway = True
            UpdateStatusMessageNoError("")


            ' Reloads setupFilePath so the dialog opens in the folder last stored in the registry.
            GetFilePathsFromRegistry()

            setupFile = New OpenFileDialog()
            With setupFile
                .InitialDirectory = setupFilePath
                .Title = "Select setup file"
                .Multiselect = False
                .DefaultExt = ".cfg"
                ' Shows only setup files named for the connected device, e.g. serial 12345 lists
                ' files matching SN12345*.cfg.
                .Filter = "SN " & device.SerialNumber & " setup files|SN" & device.SerialNumber & "*.cfg"
                ' Cancelling the dialog must undo the two state changes made above before leaving.
                If .ShowDialog() <> Windows.Forms.DialogResult.OK Then
                    MenuStrip1.Enabled = True
                    configUnderway = False
                    Exit Sub
                End If
            End With

            ' Cancel here leaves the device untouched, because nothing has been read from the file
            ' or written to the device yet.
            If MsgBox("CAUTION:  Are you sure you want to configure the device from file?", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                MenuStrip1.Enabled = True
                configUnderway = False
                Exit Sub
            End If

            'Read file to get device setup parameters:

            selectedFilename = setupFile.FileName

            ' First pass: values are only collected, so a serial number mismatch found anywhere in
            ' the file aborts before any device write.
            setupFTools = New StreamReader(selectedFilename)

            ' The file name has already been copied, so the dialog can be released here.
            setupFile.Dispose()

            While Not setupFTools.EndOfStream

                setupLine = setupFTools.ReadLine()

                ' Each line has the form name|value, e.g. "PR|3" gives name PR and value 3. Any
                ' fields after the second are ignored. A line without "|" makes index 1 out of
                ' range and goes to the Catch.
                setParameters = setupLine.Split("|"c)

                parameterName = setParameters(0)
                value = setParameters(1)

                ' Names not listed here are skipped in this pass. A parameter absent from the file
                ' keeps its empty-string default, which is still sent below.
                Select Case parameterName

                    Case "BL"
                        defaultBL = value

                    Case "BR"
                        defaultBR = value

                    Case "PI"
                        PI = value

                    Case "PR"
                        PR = value

                    Case "SN"
                        ' If the file has no SN line, no serial check is made.
                        If value <> device.SerialNumber Then
                            MsgBox("Serial number in setup file does not match current device.  Device will not be set up from file.", MsgBoxStyle.OkOnly, "Serial number mismatch")
                            ' Closes the reader before the early exit so the file is not left
                            ' open.
                            setupFTools.Close()
                            MenuStrip1.Enabled = True
                            configUnderway = False
                            Exit Sub
                        End If

                    Case "TI"
                        TI = value

                    Case "TR"
                        TR = value

                    Case "UN"
                        UN = value

                End Select

            End While

            setupFTools.Close()
            setupFTools.Dispose()

            'UN needs to be set before PR and TR values:

            UpdateStatusMessageNoError("Setting UN=" & UN)
            ' Each write below reports a failure by message box and error log and then continues
            ' with the next parameter.
            comPort.SetParameter("EW", "UN", UN)
            If Not comPort.Success Then
                MsgBox("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting UN=" & UN & ":  " & comPort.SerialErrorMessage)
                clsGlobal.AppendToErrorLog("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting UN=" & UN & ":  " & comPort.SerialErrorMessage)
            End If

            UpdateStatusMessageNoError("Setting PR=" & PR)
            comPort.SetParameter("EW", "PR", PR)
            If Not comPort.Success Then
                MsgBox("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting PR=" & PR & ":  " & comPort.SerialErrorMessage)
                clsGlobal.AppendToErrorLog("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting PR=" & PR & ":  " & comPort.SerialErrorMessage)
            End If


            UpdateStatusMessageNoError("Setting TR=" & TR)
            comPort.SetParameter("EW", "TR", TR)
            If Not comPort.Success Then
                MsgBox("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting TR=" & TR & ":  " & comPort.SerialErrorMessage)
                clsGlobal.AppendToErrorLog("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting TR=" & TR & ":  " & comPort.SerialErrorMessage)
            End If

            UpdateStatusMessageNoError("Setting PI=" & PI)
            comPort.SetParameter("EW", "PI", PI)
            If Not comPort.Success Then
                MsgBox("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting PI=" & PI & ":  " & comPort.SerialErrorMessage)
                clsGlobal.AppendToErrorLog("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting PI=" & PI & ":  " & comPort.SerialErrorMessage)
            End If

            UpdateStatusMessageNoError("Setting TI=" & TI)
            comPort.SetParameter("EW", "TI", TI)
            If Not comPort.Success Then
                MsgBox("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting TI=" & TI & ":  " & comPort.SerialErrorMessage)
                clsGlobal.AppendToErrorLog("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting TI=" & TI & ":  " & comPort.SerialErrorMessage)
            End If


            'Configure device from parameters in file:


            setupFiles = New StreamReader(selectedFilename)

            ' Second pass: a fresh reader starts the file again from its first line.
            While Not setupFiles.EndOfStream

                setupLine = setupFiles.ReadLine()

                setParameters = setupLine.Split("|"c)

                parameterName = setParameters(0)
                value = setParameters(1)

                Select Case parameterName

                    ' The three groups below are never written by this pass. The first is skipped
                    ' outright, the second was already written in fixed order above, and BL/BR are
                    ' handled in the baud section at the end.
                    Case "FL", "FR", "FS", "GR", "GP", "H1", "HY", "M1", "M2", "M3", "M4", "MN", "MN", "PF", "SN", "TC", "VR"
                        'Do nothing.

                    Case "PI", "PR", "TI", "TR", "UN"
                        'Do nothing

                    Case "BL", "BR"
                    'Do nothing

                    Case Else
                        ' Every other parameter is written in the order it appears in the file.
                        UpdateStatusMessageNoError("Setting " & parameterName & "=" & value)
                        comPort.SetParameter("EW", parameterName, value)
                        If Not comPort.Success Then
                            MsgBox("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting " _
                        & parameterName & "=" & value & ":  " & comPort.SerialErrorMessage)
                            clsGlobal.AppendToErrorLog("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting " _
                        & parameterName & "=" & value & ":  " & comPort.SerialErrorMessage)
                        End If


                End Select

            End While

            setupFiles.Close()

            '===============================================
            'BR and BL must be set last (in that order).
            '===============================================

            If device.DeviceType <> "745" Then  'baud broadcast command not supported by Model 745.

                'The following is done to avoid having to enter the device's 99 command passcode:

                sString = comPort.DevID
                ' Saves the current device ID in sString first so it can be restored after the
                ' broadcast commands, then reads the current BL value.
                response = comPort.GetParameter("BL")
                If Not comPort.Success Then
                    MsgBox("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while getting BL value:  " & comPort.SerialErrorMessage)
                    clsGlobal.AppendToErrorLog("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while getting BL value:  " & comPort.SerialErrorMessage)
                End If

                'Set the device ID to "99".
                'We want all devices to respond to the commands.

                If response = "1" Then  'Set broadcast ON device responds to broadcast commands.

                    ' ID "99" addresses every device on the line.
                    comPort.DevID = "99"

                    'Turn the broadcast ON so that all devices will respond to the commands.

                    UpdateStatusMessageNoError("Setting BL = 0")
                    ' BL is written as "0" under ID 99 only when the read-back value was "1";
                    ' otherwise BL is left as it is until the end.
                    comPort.SendWriteCommand("EW", "BL", "0")

                    If Not comPort.Success Then
                        MsgBox("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting BL = 0:  " & comPort.SerialErrorMessage)
                        clsGlobal.AppendToErrorLog("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting BL = 0:  " & comPort.SerialErrorMessage)
                    End If

                End If

                'Add a time delay before sending the next command so that the previous one can be completed.

                For i = 1 To 10
                    ' Ten 100 ms sleeps give about one second of delay, and DoEvents keeps the
                    ' form repainting during the wait.
                    TNPUtil.Sleep(100)
                    System.Windows.Forms.Application.DoEvents()
                Next

                'Set the device ID to Broadcast Mode ("99").

                comPort.DevID = "99"

                'Set BR to BR value in file:


                UpdateStatusMessageNoError("Setting BR = " & defaultBR)
                ' BR is sent as a plain command under ID 99 rather than through SetParameter.
                comPort.SendSimpleCommand("BR=" & defaultBR)

                If Not comPort.Success Then
                    MsgBox("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting BR=" & defaultBR & ":  " & comPort.SerialErrorMessage)
                    clsGlobal.AppendToErrorLog("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting BR=" & defaultBR & ":  " & comPort.SerialErrorMessage)
                End If

                'Find out if device responded to baud broadcast command.
                'The following is done to avoid having to enter the device's 99 command passcode:

                response = comPort.Get99CommandResponse("BR")
                If Not comPort.Success Then
                    MsgBox("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting BR=" & defaultBR & ":  " & comPort.SerialErrorMessage)
                    clsGlobal.AppendToErrorLog("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting BR=" & defaultBR & ":  " & comPort.SerialErrorMessage)
                End If


                ' If the file's baud differs from the current one, the local port is reopened at
                ' the new rate so later commands match the device. For example, a device at 9600
                ' with BR|19200 in the file closes the port, sets Baud to 19200 and reopens it. An
                ' empty or non-numeric BR makes CDbl throw, which is handled by the Catch.
                If device.BaudRate <> CDbl(defaultBR) Then
                    device.BaudRate = CInt(defaultBR)
                    comPort.ClosePort()
                    comPort.Baud = device.BaudRate
                    comPort.OpenPort()
                End If

                'Add a time delay before sending the next command so that the previous one can be completed.

                For i = 1 To 10
                    TNPUtil.Sleep(100)
                    System.Windows.Forms.Application.DoEvents()
                Next

                'Set BL to BL value in file:

                UpdateStatusMessageNoError("Setting BL = " & defaultBL)
                ' This write goes out at the baud rate just chosen, so it also confirms the device
                ' is reachable after the change.
                comPort.SendWriteCommand("EW", "BL", defaultBL)

                If Not (comPort.Success) Then
                    MsgBox("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting BL=" & defaultBL & ":  " & comPort.SerialErrorMessage)
                    clsGlobal.AppendToErrorLog("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting BL=" & defaultBL & ":  " & comPort.SerialErrorMessage)

                End If

                'Find out if device responded to broadcast on/off command.
                'The following is done to avoid having to enter the device's 99 command passcode:

                response = comPort.Get99CommandResponse("BL")
                ' Success here is judged from the response text rather than comPort.Success; e.g.
                ' with BL|1 in the file the response must contain "BL=1".
                If Not response.Contains("BL=" & defaultBL) Then
                    MsgBox("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting BL=" & defaultBL & ":  " & comPort.SerialErrorMessage)
                    clsGlobal.AppendToErrorLog("SetUpDeviceFromFileToolStripMenuItem_Click(): Error occurred while setting BL=" & defaultBL & ":  " & comPort.SerialErrorMessage)
                End If


                ' Restores the device ID saved before the broadcast commands, so later
                ' single-device commands reach the right unit.
                comPort.DevID = sString

            End If


            ' Reloads the tree so it reflects the values now held by the device.
            RefreshTreeList()

            configUnderway = False

            MenuStrip1.Enabled = True
            UpdateStatusMessageNoError("Device successfully set up from file.")

        Catch ex As Exception

            ' Reports the failure in three places: a message box, the status strip and the error
            ' log. Refresh forces the status text to repaint before the tree is reloaded.
            MsgBox("SetUpDeviceFromFileToolStripMenuItem_Click(): Error while setting up device from file: " & ex.Message)
            UpdateStatusMessageError("Error while setting up device from file.")
            clsGlobal.AppendToErrorLog("SetUpDeviceFromFileToolStripMenuItem_Click(): Error while setting up device from file: " & ex.Message)
            StatusStrip1.Refresh()

            RefreshTreeList()

            configUnderway = False

            MenuStrip1.Enabled = True

        End Try

    End Sub

    ''' <summary>
    ''' The serial port is closed for as long as the modal report dialog stays open, and reopened
    ''' once it closes, however the dialog was dismissed.
    ''' </summary>
    Private Sub PrintSaveConfigurationReportToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PrintSaveConfigurationReportToolStripMenuItem.Click

        comPort.ClosePort()

        My.Forms.diaReport.ShowDialog()

        comPort.OpenPort()

    End Sub

    ''' <summary>
    ''' Support is checked against the database only when the device does not already report
    ''' IQSupported. When neither source gives support, the handler exits without showing a dialog.
    ''' </summary>
    Private Sub SaveIFDiagnosticReportToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SaveIFDiagnosticReportToolStripMenuItem.Click
        Dim idiSupported As Boolean
        Dim ifReportFromDevice As String
        Dim deviceType As String
        Dim reportFilename As String
        Dim sfdSaveReport As New SaveFileDialog()
        Dim ifReport As StreamWriter
        Dim ex As Exception

        'If idiSupported is False (default value), then we need to know if
        ' idi report is supported on this device:

        If Not device.IQSupported Then

            ' MET4 and MET4A share the database key "MET"; every other type is looked up under its
            ' own name.
            If device.DeviceType = "MET4" Or device.DeviceType = "MET4A" Then
                deviceType = "MET"
            Else
                deviceType = device.DeviceType
            End If

            ' A failed lookup and a lookup that leaves idiSupported False are both treated as
            ' unsupported.
            If Not db.IFSupported(deviceType, device.FirmwareVersion, databaseFilename, idiSupported) _
            Or Not idiSupported Then
                MsgBox("IF Diagnostic report is not supported for this device.  Firmware version: " & device.FirmwareVersion, MsgBoxStyle.OkOnly, "Compatibility issue")

                clsGlobal.AppendToErrorLog("IF Diagnostic report is not supported for this device.  Firmware version: " & device.FirmwareVersion)
                Exit Sub
            End If

        End If

        Try

            'Open and save .txt file containing Info set from device:

            If device.IQSupported Or idiSupported Then
                GetFilePathsFromRegistry()
                sfdSaveReport.InitialDirectory = IFReportPath
                sfdSaveReport.FileName = "DQI3 IF Diagnostic Report - SN " & device.SerialNumber & ".txt"
                sfdSaveReport.Title = "Select IF diagnostic report file name."
                sfdSaveReport.OverwritePrompt = True

                'Make sure user does not save file to Program Files folder.

                GetFilePathsFromRegistry()
                sfdSaveReport.InitialDirectory = IFReportPath
                sfdSaveReport.FileName = "DQI3 IF Diagnostic Report - SN " & device.SerialNumber & ".txt"
                sfdSaveReport.Title = "Select IF diagnostic report file name."
                sfdSaveReport.OverwritePrompt = True

                ' The dialog is shown again until the chosen directory does not contain "Program
                ' Files". Cancelling skips the write for that round.
                Do
                    If sfdSaveReport.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                        ' This is a plain substring test, so a folder such as "C:\Program Files
                        ' (x86)\Reports" is rejected as well.
                        If Path.GetDirectoryName(sfdSaveReport.FileName).Contains("Program Files") Then
                            MsgBox("Cannot store user files under the Program Files folder.  Please choose another location.")
                        Else
                            reportFilename = sfdSaveReport.FileName

                            ' The file is created, or overwritten, before the device is queried,
                            ' so a failed read can leave an empty file behind.
                            ifReport = New StreamWriter(reportFilename)

                            UpdateStatusMessageNoError("Saving IF diagnostic report to file...")

                            Try

                                ' The whole report text from the device is written in one call.
                                ifReportFromDevice = comPort.GetIFReport(4)

                                ifReport.Write(ifReportFromDevice)

                                UpdateStatusMessageNoError("IF Diagnostic report saved to file.")
                                ' The chosen folder is stored in the registry only after a
                                ' successful write, so the next save dialog opens there.
                                IFReportPath = Path.GetDirectoryName(sfdSaveReport.FileName)
                                SaveFilePathsToRegistry()

                            Catch ex2 As Exception

                                MsgBox("SaveIFReportMenuItem_Click():  " & ex2.Message, MsgBoxStyle.OkOnly, "Error")
                                UpdateStatusMessageError("IF Diagnostic report not saved to file.")
                                clsGlobal.AppendToErrorLog("SaveIFReportMenuItem_Click():  " & ex2.Message)

                            Finally

                                ' Runs whether or not the read succeeded, so the file handle is
                                ' always released.
                                ifReport.Close()
                                ifReport.Dispose()

                            End Try

                        End If
                    End If
                Loop Until Not Path.GetDirectoryName(sfdSaveReport.FileName).Contains("Program Files")

            End If


        Catch ex
            ' Catches errors from the dialog or from creating the file; errors while reading from
            ' the device are handled by the inner Catch.
            MsgBox("SaveIFDiagnosticReportToolStripMenuItem_Click(): " & ex.Message)
            clsGlobal.AppendToErrorLog("SaveIFDiagnosticReportToolStripMenuItem_Click(): " & ex.Message)
        End Try


    End Sub

End Class
