Option Strict Off
Option Explicit On

Imports System.IO
Imports DevExpress.XtraTreeList.Nodes


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Dim d As DateTime

#Region "CONFIGURATION TAB"

    '---------------------------------------------------------------------------------------------------'
    '                                   C O N F I G U R A T I O N   T A B                               '
    '---------------------------------------------------------------------------------------------------'

    Private Sub InitializeConfigTab()
        Dim IQDeviceDetected As Boolean = False
        ' MET4 and MET4A are rewritten to "MET" below and restored near the end of the Try block.
        ' The Catch restores them as well, so after an exception device.DeviceType reads its
        ' original value.
        Dim DeviceType As String = device.DeviceType    'save device type in a temporary variable

        Try
            Me.Refresh()

            'Setup the activity indicator
            ShowActivityIndicator(pbActivityIndicator, TreeList1, TreeList1.Width / 2, TreeList1.Height / 2)

            'Make the GUI unavailable while the device is working
            ConfigTabUIBusy()

            'Display the config tab
            TabControl1.SelectTab(0)

            'Get the serial port settings of the selected device
            comPort.NumRetries = 2          'Set the number of fixed retries when getting data

            comPort.PortNum = device.COMPort
            comPort.Baud = device.BaudRate
            comPort.DevID = device.DeviceID
            comPort.OpenPort()      'Open the COM port

            'Treat MET4 and MET4A devices as MET devices while their parameters are read
            If device.DeviceType = "MET4" Or device.DeviceType = "MET4A" Then device.DeviceType = "MET"

            'If iq supported, then use iq.
            If device.IQSupported Then
                ' The port stays closed during the IQ metadata reads and is reopened afterwards,
                ' so it is open again whichever branch runs.
                comPort.ClosePort()

                'Get the iq database from the device.
                iq.GetIQCommandDataFull(True)

                'Get the command groups.
                If cmdGroups Is Nothing Then iq.GetIQCommandGroups(True, cmdGroups)

                comPort.OpenPort()      'open the com port

                ' The filter was already set to IQ in DetectDevices(), set the dialog here without changing the filter.
                cboSetups.Items.Clear()
                ' If cmdGroups is empty, GetUpperBound(0) is -1 and nothing is added. Then
                ' cboSetups.SelectedIndex = 0 throws and lands in the Catch.
                For i = 0 To cmdGroups.GetUpperBound(0)
                    cboSetups.Items.Add(cmdGroups(i).GroupName)
                Next

                'Display the command values in the command values table.
                InitializeCommandValuesTableByIQ()

            Else        'If device is not IQ capable, use database.

                'Get the command database from the database.  If no command data is found, but a data for a generic device, set the generic device flag.
                If db.GetCommandDataFromDB(device.DeviceType, device.FirmwareVersion, databaseFilename, True) = False Then

                    'If a generic command set has not been set yet, try to update the command set with generic data first.
                    If genericDevice = False Then
                        MsgBox("Database does not provide specific support for this device.  Only basic configuration functions are available.  " _
                               & "Check the Prinozo website at www.prinozo.example to update DQI 3.",
                               MsgBoxStyle.OkOnly, "Device not specifically supported")

                        ' The flag is set before the GENERIC lookup, so the warning appears only
                        ' once for this form instance even if this method runs again.
                        genericDevice = True        'set the generic flag as true

                        'If there are no generic commands, then exit the program.
                        If db.GetCommandDataFromDB("GENERIC", device.FirmwareVersion, databaseFilename, False) = False Then
                            ' Application.Exit only asks the message loops to stop and returns.
                            ' Exit Sub is still needed so the method does not go on without any
                            ' command data.
                            Application.Exit()
                            Exit Sub
                        End If
                    Else

                        'If there is no device command data and the generic command data has already been set, reset the data
                        '      so that all commands are valid.
                        db.GetCommandDataFromDB("GENERIC", device.FirmwareVersion, databaseFilename, False)
                    End If
                End If

                'Get the command groups.
                cboSetups.Items.Clear()
                ' Groups fall back to GENERIC independently of the command data. A device can
                ' therefore have its own commands but generic groups, or the reverse.
                If db.GetCommandGroups(device.DeviceType, device.FirmwareVersion, databaseFilename, True, cmdGroups) = False Then
                    If db.GetCommandGroups("GENERIC", device.FirmwareVersion, databaseFilename, False, cmdGroups) = False Then
                        Application.Exit()
                        Exit Sub
                    Else
                        For i = 0 To cmdGroups.GetUpperBound(0)
                            cboSetups.Items.Add(cmdGroups(i).GroupName)
                        Next
                    End If
                Else
                    For i = 0 To cmdGroups.GetUpperBound(0)
                        cboSetups.Items.Add(cmdGroups(i).GroupName)
                    Next
                End If
                cboSetups.Refresh()

                'Display the command values in the command values table.
                InitializeCommandValuesTableByQuery()
            End If

            'Select the first setup in the configuration combobox
            cboSetups.SelectedIndex = 0

            UpdateStatusMessageNoError("")

            'If the GUI has just read the parameters from a MET device from a series 3 or 4, set the device type
            '       back to its original value.
            If device.DeviceType = "MET" Then device.DeviceType = DeviceType

            ' Reached only on success. After an exception the config controls stay disabled
            ' because ConfigTabUIBusy has already run.
            ConfigTabUIIdle()

        Catch ex As Exception
            If device.DeviceType = "MET" Then device.DeviceType = DeviceType
            MsgBox("InitializeConfigTab(): " & ex.Message)
            AppendToErrorLog("InitializeConfigTab(): " & ex.Message)
        End Try
    End Sub

#Region "CONFIG SCREEN SHARED METHODS"

    '---------------------------------------------------------------------------------------------------'
    '                           C O N F I G    S C R E E N    S H A R E D    M E T H O D S              '
    '---------------------------------------------------------------------------------------------------'

    Private Function ValidateParameterUpdate(ByVal setValue As String, ByVal responseValue As String, ByVal range As String, Optional ByVal validateAsString As Boolean = False) As Boolean
        Try

            ' Exact, case-sensitive string comparison with no trimming. It applies when the range
            ' is "VARIOUS" or contains "CHARACTERS" (either in any case), or when the caller asks
            ' for it. So "1.0" against "1.00" fails here.
            If range.ToUpper = "VARIOUS" Or range.ToUpper.Contains("CHARACTERS") Or validateAsString = True Then    'if values are to be treated as a strings 

                If responseValue = setValue Then
                    Return True
                Else
                    Return False
                End If
            ElseIf range.ToUpper = "FLOATING-POINT" Then    'if values are to be treated as floating point numbers

                'convert the values to floating point numbers
                Dim setDouble = CDbl(setValue)
                Dim responseDouble = CDbl(responseValue)

                ' The response is rounded to as many decimal places as the set value carries
                ' before comparing. For example, at 1 place a response of 2.4999 becomes 2.5 and
                ' matches a set value of 2.5. Math.Round uses banker's rounding by default, so a
                ' response of 2.25 rounded to 1 place gives 2.2, not 2.3.
                Dim nDecPlaces As Integer = NumberOfDecimalPlaces(CDbl(setValue))

                Dim responseValueRounded As Double = Math.Round(responseDouble, nDecPlaces)

                If responseValueRounded = setDouble Then
                    Return True
                Else
                    Return False
                End If

            ElseIf Integer.TryParse(responseValue, Nothing) Then    'If responseValue can be parsed as integer and range is contains a numeric range (not various)...
                If setValue.Contains(".") Then                      'see if setValue can also be parsed as an integer.  If setValue is a floating point number
                    ' Chr(46) is ".". A set value of "1." becomes "1" and "2.0" or "2.00" becomes
                    ' "2". "2.5" is left as it is and fails the integer parse below. A non-numeric
                    ' part after the dot makes CInt throw, which is caught and returned as False.
                    Dim tempArray As String() = setValue.Split(Chr(46))     'split it to a string array

                    'If the float can be represented only by an integer, then strip off the decimal point and zero.
                    If (tempArray(1).Length = 0 OrElse CInt(tempArray(1)) = 0) Then    'if the second portion of the array either has length zero (like 1.)..
                        setValue = tempArray(0)                                     ' (this never happens....response will return like "1.00" for MET tab) OR
                    End If                                                          'is just a zero (like 2.0), then strip it to just an integer
                End If


                If Integer.TryParse(setValue, Nothing) Then         'if setValue can be parsed as and integer...

                    If Integer.Parse(responseValue) = Integer.Parse(setValue) Then      'if responseValue and setValue are the same then setValue is valid
                        Return True
                    Else
                        Return False
                    End If
                Else                                                'if setValue is not a float represented by an integer, then it is not a valid integer
                    Return False
                End If
            Else                                                'If responseValue cannot be converted into an integer and range is not "various", the responseValue is invalid
                ' A non-integer response in a numeric range is rejected even if it is textually
                ' identical to the set value.
                Return False
            End If

        Catch ex As Exception
            MsgBox("ValidateParameterUpdate(): " & ex.Message)
            AppendToErrorLog("ValidateParameterUpdate(): " & ex.Message)
            Return False
        End Try
    End Function

    Private Sub btnNumericHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNumericHelp.Click
        Try
            'Display the help form for the numeric tab
            Dim HelpForm As Form = New diaHelp("NumericHelp")
            HelpForm.ShowDialog()
            HelpForm.Dispose()
        Catch ex As Exception
            MsgBox("btnNumericHelp_Click(): " & ex.Message)
            AppendToErrorLog("btnNumericHelp_Click(): " & ex.Message)
        End Try
    End Sub


#End Region

#End Region

#Region "GENERAL NAVIGATION BUTTONS" 'Back To Startup (x5)

    '  ---------------------------------------------------------------------------------------------------'
    '  '                          G E N E R A L    N A V I G A T I O N    B U T T O N S                   '
    '  ---------------------------------------------------------------------------------------------------'

    'Returns the user to the DeviceType selection form.
    Private Sub btnReturnToStartup_Config_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReturnToStartup_Config.Click
        ' Each return button acts only when its tab's underway flag is False, and beeps otherwise.
        ' The port is closed before the startup form takes over.
        If configUnderway = False Then
            comPort.ClosePort()
            TransferToDetectDevicesForm()
        Else
            Beep()
        End If
    End Sub

    Private Sub btnReturnToStartup_Numeric_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReturnToStartup_Numeric.Click
        If numericUnderway = False Then
            comPort.ClosePort()
            TransferToDetectDevicesForm()
        Else
            Beep()
        End If
    End Sub

    Private Sub btnReturnToStartup_Graphic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReturnToStartup_Graphic.Click
        If graphicUnderway = False Then
            comPort.ClosePort()
            TransferToDetectDevicesForm()
        Else
            Beep()
        End If

    End Sub

    Private Sub TransferToDetectDevicesForm()
        ' Cleared before Me.Close() so the flag already reads False while this form closes. The
        ' startup form is shown first so the app always has a visible form.
        exitApp = False                 'Set exitApp flag to false to specify that the app is not closing
        frmDetectDevices.Show()         'Show the appStartupForm
        Me.Close()                      'Close the current form
    End Sub

#End Region

#Region "GRAPHIC TAB"

    '---------------------------------------------------------------------------------------------------'
    '                                   G R A P H I C   T A B                                           '
    '---------------------------------------------------------------------------------------------------'

    Private Sub btnGraphicStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGraphicStart.Click
        UpdateGraph(True)
    End Sub

    Private Sub btnGraphicStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGraphicStop.Click
        ' This handler only raises the flag; it does not stop any reading itself.
        graphicAbort = True       ' Abort the reading of the data by setting the boolean value of graphicAbort to True
    End Sub


#Region "GraphicUIStatus"

    '---------------------------------------------------------------------------------------------------'
    '                       G R A P H I C   U I   S T A T U S   M E T H O D S                           '
    '---------------------------------------------------------------------------------------------------'

    Private Sub GraphicTabUIIdle()
        Try
            ' graphicUnderway is the flag the graphic return button checks, so it must be cleared
            ' here and set in GraphicTabUIBusy.
            graphicUnderway = False
            btnGraphicStart.Enabled = True
            btnGraphicResume.Enabled = True
            btnGraphicStop.Enabled = False
            cboMeasurementType.Enabled = True
            btnReturnToStartup_Graphic.Enabled = True
            btnGraphicHelp.Enabled = True
            chkGraphicLogData.Enabled = True
            btnGraphicOptions.Enabled = True
            UpdateStatusMessageNoError("Idle.")
        Catch ex As Exception
            MsgBox("GraphicTabUIIdle(): " & ex.Message)
            AppendToErrorLog("GraphicTabUIIdle(): " & ex.Message)
        End Try
    End Sub

    Private Sub GraphicTabUIBusy()
        graphicUnderway = True
        btnGraphicStart.Enabled = False
        btnGraphicResume.Enabled = False
        btnGraphicStop.Enabled = True
        cboMeasurementType.Enabled = False
        btnReturnToStartup_Graphic.Enabled = False
        btnGraphicHelp.Enabled = False
        chkGraphicLogData.Enabled = False
        btnGraphicOptions.Enabled = False
    End Sub

#End Region

    Private Sub chkGraphicLogData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGraphicLogData.CheckedChanged
        Try
            Dim logPathName As String        'returned from the path name selected by the user

            If chkGraphicLogData.Checked = True Then    'if the user wants to log data

                ' Loaded before the dialog so the save at 368 writes back current options rather
                ' than stale ones.
                frmGraphicOptions.GetGraphicConfigDataFromRegistry()      'get the latest data from the registry

                'Get the directory in which to save the log file from the user
                Dim sdia As New SaveFileDialog()
                sdia.InitialDirectory = logFilePath
                sdia.Filter = "Text|*.txt"
                sdia.OverwritePrompt = True

                If sdia.ShowDialog() = DialogResult.OK Then         'if the user selected a file for logging data
                    ' Only the directory is kept; it becomes the starting folder the next time
                    ' logging is turned on.
                    logFilePath = Path.GetDirectoryName(sdia.FileName)      'set the default log path to the user's selected directory

                    frmGraphicOptions.SaveGraphicConfigDataToRegistry()     'save the graphic configuration data

                    'Get the filename to save the data with
                    logPathName = sdia.FileName


                    ' StreamWriter(path) truncates an existing file; the overwrite was already
                    ' confirmed by OverwritePrompt.
                    lsw = New StreamWriter(logPathName)             'Open the file for logging data
                Else
                    ' Unchecking from inside this handler raises CheckedChanged again, which then
                    ' runs the Else branch and closes any earlier writer.
                    chkGraphicLogData.Checked = False               'If the user cancels the logging of data, set the check mark to false
                End If
            Else
                If (Not IsNothing(lsw)) Then lsw.Close()            'If the file has been previously opened, close the filestream used for logging data

                If (Not IsNothing(lsw)) Then lsw.Dispose()          'and dispose of it.
            End If

        Catch ex As Exception
            MsgBox("chkGraphicLogData_CheckedChanged(): " & ex.Message)
            AppendToErrorLog("chkGraphicLogData_CheckedChanged(): " & ex.Message)
        End Try
    End Sub

    Private Sub btnGraphicOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGraphicOptions.Click
        frmGraphicOptions.ShowDialog()
    End Sub


    Private Sub btnGraphicClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGraphicClear.Click
        Dim response As MsgBoxResult

        Try
            response = MsgBox("                     Clear the graph?", vbYesNo, "")

            If response = MsgBoxResult.Yes Then      ' User chose Yes.
                ' Resume stays disabled after a clear until GraphicTabUIIdle enables it again.
                clearButtonClicked = True           'Set the clearButtonClicked boolean flag to true
                plot.ClearPlot()                    'clear the graph
                btnGraphicResume.Enabled = False
            End If

        Catch ex As Exception
            MsgBox("btnGraphicClear_Click(): " & ex.Message)
            AppendToErrorLog("btnGraphicClear_Click(): " & ex.Message)
        End Try
    End Sub
#Region "ConfigUIStatus"

    '---------------------------------------------------------------------------------------------------'
    '                        C O N F I G    U I   S T A T U S    M E T H O D S                           '
    '---------------------------------------------------------------------------------------------------'

    Private Sub ConfigTabUIBusy()
        cboSetups.Enabled = False
        btnReturnToStartup_Config.Enabled = False
        btnConfigHelp.Enabled = False
        MenuStrip1.Enabled = False
    End Sub

    Private Sub ConfigTabUIIdle()
        cboSetups.Enabled = True
        btnReturnToStartup_Config.Enabled = True
        btnConfigHelp.Enabled = True
        MenuStrip1.Enabled = True


    End Sub


#End Region

#End Region

#Region "GRAPHIC SCREEN SHARED METHODS"

    '---------------------------------------------------------------------------------------------------'
    '                          G R A P H I C    S C R E E N    S H A R E D    M E T H O D S            '
    '---------------------------------------------------------------------------------------------------'

    Private Sub btnGraphicHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGraphicHelp.Click
        'Display the help form for the graphic tab
        Dim HelpForm As Form

        HelpForm = New diaHelp("GraphicHelp")
        HelpForm.ShowDialog()
        HelpForm.Dispose()
    End Sub

    Private Sub PopulateTreeList()
        Try

            Dim commandName As String = ""
            Dim currentValue As String = ""
            Dim nextValue As String = ""
            Dim parentNode As TreeListNode = Nothing
            Dim node As TreeListNode
            Dim valueRead As Boolean

            ' Both flags cover the whole load and are reset when it ends or fails.
            dgvInitializing = True
            configUnderway = True

            HideActivityIndicator(pbActivityIndicator)      'hide the activity indicator
            TreeList1.ClearNodes()

            ' A SelectedIndex of -1 (no setup selected) makes cmdGroups(setupSelection) throw
            ' inside the loop.
            Dim setupSelection As Integer = cboSetups.SelectedIndex      'Get the setup selection of the combo box

            db.OpenCommandValueTable(databaseFilename)          'open the command value table

            If device.IQSupported = True Then

                TreeList1.BeginUnboundLoad()
                'For all of the commands in the IQ Metadatabase...
                For i As Integer = 0 To iq.IQCommandCount - 1
                    commandName = iq.Database.Commands(i).CommandName       'get the command name

                    If cmdGroups(setupSelection).Commands.Contains(commandName) Then     'if the command is part of the setup selection...

                        'If the device is a 745 device and the command is BL, BR, DM or DO, do NOT put it in the menu.
                        '    We do NOT want to portray to the user that there are more commands than there actually are
                        '    on the 745, so those just won't be copied into the table.  The setup file will have zeros in these
                        '    locations

                        If Not (device.DeviceType = "745" And commandName = "BL" Or device.DeviceType = "745" And commandName = "BR" Or device.DeviceType = "745" And commandName = "DM" Or device.DeviceType = "745" And commandName = "DO") Then

                            'Update the command value in the database with the value read from the device
                            valueRead = db.QueryCommandValueTable(commandName, currentValue, nextValue, True)       'get the command's current value from the device

                            'Put the data into the Treelist.  Display the description of each command in the first column.
                            If valueRead = True Then      'this path should never be taken...all command read values should be initialized to zero when database initialized
                                node = TreeList1.AppendNode(New Object() {commandName, iq.Database.Commands(i).CommandDescription, iq.Database.Commands(i).CommandRange, currentValue}, parentNode)
                            End If
                        End If

                    End If
                    ' DoEvents lets other handlers run partway through the load. That is why
                    ' configUnderway is set above and checked by the return button.
                    System.Windows.Forms.Application.DoEvents()

                Next
                ' One empty row is always appended as the last node, even when no command matched
                ' the selected setup.
                node = TreeList1.AppendNode(New Object() {"", "", "", ""}, parentNode)
                TreeList1.EndUnboundLoad()
            Else

                TreeList1.BeginUnboundLoad()
                'For all of the commands in the database...
                For i As Integer = 0 To db.Database.CommandCount - 1
                    commandName = db.Database.Commands(i).CommandName       'get the command name

                    If cmdGroups(setupSelection).Commands.Contains(commandName) Then     'if the command is part of the setup selection...

                        'Update the command value in the database with the value read from the device
                        valueRead = db.QueryCommandValueTable(commandName, currentValue, nextValue, True)       'get the command's current value from the device

                        'Put the data into the Treelist.  Display the description of each command in the first column.
                        If valueRead = True Then      'this path should never be taken...all command read values should be initialized to zero when database initialized
                            node = TreeList1.AppendNode(New Object() {commandName, db.Database.Commands(i).CommandDescription, db.Database.Commands(i).CommandRange, currentValue}, parentNode)
                        End If

                    End If
                    System.Windows.Forms.Application.DoEvents()
                Next
                node = TreeList1.AppendNode(New Object() {"", "", "", ""}, parentNode)
                TreeList1.EndUnboundLoad()
            End If

        Catch ex As Exception
            MsgBox("PopulateTreeList(): " & ex.Message)
            AppendToErrorLog("PopulateTreeList(): " & ex.Message)
        Finally
            db.CloseCommandValueTable()

            configUnderway = False
            dgvInitializing = False
        End Try
    End Sub

    Private Function GetTreeListComboBoxMenuItems(ByVal command As String, ByRef menuItems() As String) As Boolean
        Try

            If device.IQSupported = True Then

                ' Reset first so an unknown command, or one with empty MenuItems, comes back as
                ' Nothing while the function still returns True. The loop does not stop at a
                ' match, so a repeated name takes the last match. Chr(124) is "|", so "Off|On"
                ' gives {"Off", "On"}.
                menuItems = Nothing

                'For all of the commands in the IQ Metadatabase...
                For i As Integer = 0 To iq.Database.Commands.GetUpperBound(0)
                    'get the command name
                    If iq.Database.Commands(i).CommandName = command Then

                        'Populate the combo box with the menu items from the database
                        If Not iq.Database.Commands(i).MenuItems = "" Then
                            menuItems = iq.Database.Commands(i).MenuItems.Split(Chr(124))
                        End If
                    End If
                Next
            Else
                menuItems = Nothing

                'For all of the commands in the database...
                For i As Integer = 0 To db.Database.Commands.GetUpperBound(0)
                    'get the command name
                    If db.Database.Commands(i).CommandName = command Then
                        'Populate the combo box with the menu items from the database
                        If Not db.Database.Commands(i).MenuItems = "" Then
                            menuItems = db.Database.Commands(i).MenuItems.Split(Chr(124))
                        End If
                    End If
                Next
            End If

            ' True means only that no exception occurred; callers must check menuItems for
            ' Nothing.
            Return True

        Catch ex As Exception
            MsgBox("GetTreeListComboBoxMenuItems(): " & ex.Message)
            AppendToErrorLog("GetTreeListComboBoxMenuItems(): " & ex.Message)
            Return False
        End Try
    End Function

    'Use this method to show the activity indicator
    Private Sub ShowActivityIndicator(ByVal pb As PictureBox, ByVal parent As Object, ByVal xpos As Integer, ByVal ypos As Integer)
        Try
            With pb
                .Parent = parent
                .Image = My.Resources.ActivityIndicator
                .SizeMode = PictureBoxSizeMode.Zoom
                .BackColor = Color.Transparent
                .Location = (New Point(xpos, ypos))
                .Visible = True

            End With
        Catch ex As Exception
            MsgBox("ShowActivityIndicator(): " & ex.Message)
            AppendToErrorLog("ShowActivityIndicator(): " & ex.Message)
        End Try
    End Sub

    'Use this to hide the activity indicator
    Private Sub HideActivityIndicator(ByVal pb As PictureBox)
        pb.Visible = False

    End Sub



    Private Sub cboMeasurementType_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cboMeasurementType.MouseWheel
        'Get rid of the mouse wheel so a user cannot change settings while using the mouse wheel to scroll the screen

        Dim HandledMouseEvent As System.Windows.Forms.HandledMouseEventArgs

        If cboMeasurementType.DroppedDown = False Then     'if the combo box is closed...
            ' Windows Forms raises MouseWheel with HandledMouseEventArgs; Mono passes plain
            ' MouseEventArgs, with nothing to set. Setting Handled to True stops a closed combo
            ' box from changing its selection under the wheel.
            HandledMouseEvent = TryCast(e, System.Windows.Forms.HandledMouseEventArgs) 'convert to a different class that has handled available
            If HandledMouseEvent IsNot Nothing Then HandledMouseEvent.Handled = True 'set the handled flag so the event Is no longer handled
        End If
    End Sub


    'This processes when a user drops down the list of measurement types and selects a new type.
    Private Sub cboMeasurementType_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMeasurementType.TextChanged
        Dim cbo As ComboBox

        cbo = CType(sender, ComboBox)

        'Get the index of the combo box selection
        cboMeasurementTypeIndex = cbo.Items.IndexOf(cbo.Text)

    End Sub


#End Region

#Region "MENU BUTTON ITEMS"

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Application.Exit()

    End Sub


#Region "SaveAndRestoreSetupFile"
    Private Sub SaveSetupFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSetupFileToolStripMenuItem.Click
        Dim cmdname As String
        Dim cmdValue As String = String.Empty
        Dim cmdNextValue As String = String.Empty
        Dim setupFilename As String

        Try
            GetFilePathsFromRegistry()
            UpdateStatusMessageNoError("")

            Dim fbdia As New FolderBrowserDialog              ' Set fdbia for user to select the folder.

            fbdia.RootFolder = Environment.SpecialFolder.Desktop

            ' Or evaluates both sides. The fixed fallback folder is preselected even if it does
            ' not exist.
            If setupFilePath = "" Or Not Directory.Exists(setupFilePath) Then
                fbdia.SelectedPath = DQI_DATA_PATH
            Else
                fbdia.SelectedPath = setupFilePath       ' the folder is preselected based on the setupFilePath registry key
            End If
            fbdia.Description = "Choose setup file folder"

            Dim browseAgain As Boolean = True     'set the flag that allows the user to re-browse for the setup file name to true
            While browseAgain = True
                If fbdia.ShowDialog() <> DialogResult.OK Then        'if the OK button is not pressed on the dialog...
                    fbdia.Dispose()
                    Exit Sub                            'do not save the setup file and get out of the subroutine
                ElseIf If(Path.GetDirectoryName(fbdia.SelectedPath), "").Contains("Program Files") Then 'If a folder within the Program Files folder is selected...
                    MsgBox("Cannot store user files under the Program Files folder.  Please choose another location.", MsgBoxStyle.OkOnly)     'tell the user to choose another folder

                Else

                    ' Get serial number and create the setupFilename name
                    Dim today As DateTime = DateTime.Now
                    ' The "/" and ":" in a custom format are replaced by the culture's own date
                    ' and time separators. Under a culture that uses "." they survive the Replace
                    ' calls and end up in the file name. The space is kept, giving "MMddyyyy
                    ' HHmmss".
                    Dim timeDateStamp As String = today.ToString("MM/dd/yyyy HH:mm:ss")    'Put the TimeDate in a workable string format
                    timeDateStamp = timeDateStamp.Replace(":", "")                  'change the Timedatestring to replace ":" and "/" with a null to get a good filename
                    timeDateStamp = timeDateStamp.Replace("/", "")

                    ' This gives "SN<serial>_MMddyyyy HHmmss.cfg" with one-second resolution. Two
                    ' saves within the same second produce the same name and trigger the overwrite
                    ' prompt.
                    setupFilename = Path.Combine(fbdia.SelectedPath, "SN" & device.SerialNumber & "_" & timeDateStamp & ".cfg")

                    setupFilePath = fbdia.SelectedPath              'The setupFilePath obtained from the user dialog is now assigned
                    SaveFilePathsToRegistry()                      'Save the DQI file paths to the Registry
                    ' Disposed before the overwrite question because the loop ends either way from
                    ' here on.
                    fbdia.Dispose()                                 'dispose of the folder browser dialog

                    'If the setupFileName already exits, check with the user if the file should be overwritten
                    If FileExists(setupFilename) Then
                        If MsgBox("Setup file " & setupFilename & " already exists.  Overwrite existing file?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                            Exit Sub        'If the user does not want to overwrite the setup file, exit the sub
                        End If
                    End If

                    ' Opening the writer truncates any existing file, so this must stay after the
                    ' overwrite confirmation.
                    Dim setup_sw As New StreamWriter(setupFilename)             'Open the file stream for the setup file
                    Try

                        db.OpenCommandValueTable(databaseFilename)                  'Open the command value table

                        If device.IQSupported = True Then

                            'Load the value of each command in the 745 GUI tree into the setup file
                            For i As Integer = 0 To iq.Database.Commands.Count - 1
                                cmdname = iq.Database.Commands(i).CommandName       'get the command name
                                ' The value table is queried under the renamed name, and the setup
                                ' file carries only BR and IA, never BR1 or IA1.
                                If cmdname = "BR1" Then cmdname = "BR"              'BR1 is the radio button equivalent to BR on a 745.  Replace in the setup file
                                If cmdname = "IA1" Then cmdname = "IA"              'replace IA1 with IA

                                Dim valesRead As Boolean = db.QueryCommandValueTable(cmdname, cmdValue, cmdNextValue, True)
                                If valesRead = True Then
                                    ' Each line is "name|value". Commands the value table cannot
                                    ' supply are left out of the file rather than written empty.
                                    setup_sw.WriteLine(cmdname & "|" & cmdValue)
                                End If
                            Next
                        Else
                            'Load the value of each command displayed in the treelist1 into the setup file
                            For i As Integer = 0 To db.Database.CommandCount - 1
                                cmdname = db.Database.Commands(i).CommandName    'get the command name

                                Dim valesRead As Boolean = db.QueryCommandValueTable(cmdname, cmdValue, cmdNextValue, True)
                                If valesRead = True Then
                                    setup_sw.WriteLine(cmdname & "|" & cmdValue)
                                End If
                            Next
                        End If

                    Finally
                        setup_sw.Close()
                        db.CloseCommandValueTable()
                    End Try

                    UpdateStatusMessageNoError("Setup file successfully saved.")
                    browseAgain = False
                End If
            End While


        Catch ex As Exception
            MsgBox("SaveSetupFileToolStripMenuItem_Click(): Error while saving setup file: " & ex.Message)
            UpdateStatusMessageError("Error while saving setup file.")
            AppendToErrorLog("SaveSetupFileToolStripMenuItem_Click(): Error while saving setup file: " & ex.Message)
            StatusStrip1.Refresh()
        End Try
    End Sub

#End Region

#End Region


End Class
