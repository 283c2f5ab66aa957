Imports System
Imports System.Runtime.InteropServices

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Configuration"
    ''' <summary>
    ''' Writes the value in column 3 of the current node to the device and checks the reply. Column
    ''' 0 holds the command and column 2 the old value. The caller must set node first. A False
    ''' return marks the failures that set it; some paths end with True even though nothing was
    ''' written.
    ''' </summary>
    Private Function UpdateDevice() As Boolean
        Dim response() As String
        Dim j As Integer
        Dim param As String
        Dim qresp As String
        Dim mdValue As Integer
        Dim input1 As Integer
        Dim Command As String
        Dim tempstring As String
        Dim ps As Boolean = True
        Dim TH As String
        Dim IDhash As String
        Dim success As Boolean = True
        input1 = 0
        qresp = ""
        param = ""
        tempstring = ""
        IDhash = ""
        TH = ""
        Dim currentID As String = Nothing

        Try
            ' True is the default; the failure paths below set it to False where needed.
            UpdateDevice = True

            currentID = comPort.DevId
            Command = node.GetValue(0)
            Command = Command.ToUpper
            Dim newval As String = node.GetValue(3)  'this is the new parameter value the user entered
            Dim oldval As String = node.GetValue(2)  ' this is the existing parameter value
            UpdateStatusMessageNoError("Updating device...")

            'Test to see if the new value returned any error messages.  
            'If not, then take only OK response.  Otherwise, take just the error message.
            If newval <> Nothing Then
                ' Only the text before the first semicolon is kept. For example, "12;>OK" becomes
                ' "12" and "5;>ERROR" becomes "5".
                If newval.Contains(";>OK") Or newval.Contains(";>ERROR") Then
                    Dim splitResponse() As String = newval.Split(";")
                    newval = splitResponse(0)
                End If
            End If

            ' Three seconds are allowed for a reply. Every branch below shares this timeout.
            comPort.MeasurementTimeoutMs = 3000  'allow enough time for any strange response


            Select Case Command

                Case "BL" 'baud change
                    ' Address 99 is used for this write. Every Exit Try after this point must set
                    ' DevID back to currentID first, because the restore at the end of the Try is
                    ' skipped when Exit Try is taken.
                    comPort.DevID = "99"
                    comPort.SendWriteCommand("EW", Command, newval)
                    If comPort.Success = False Then
                        UpdateStatusMessageError("Tx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                        clsGlobal.AppendToErrorLog("UpdateDevice(): Tx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                        RestoreValueCellToCurrentParameterValue(Command)
                        comPort.DevID = currentID
                        Exit Try
                    End If
                    qresp = comPort.Get99CommandResponse(Command) 'get the response - should be BL=newval
                    If qresp.Contains("BL=" & newval) Then
                        UpdateStatusMessageNoError(Command.ToUpper & " updated successfully.")
                        UpdateCommandValueTable("BL", newval)
                        node.SetValue(3, newval)
                    Else
                        RestoreValueCellToCurrentParameterValue(Command)
                        UpdateStatusMessageError("Could not update " & Command.ToUpper & ".  Value may be out of range.")
                        clsGlobal.AppendToErrorLog("UpdateDevice(): Could not update " & Command.ToUpper & ".  Value may be out of range.")
                    End If
                    'the measurement string is identical, so we dont want it to be processed in this routine, set to false
                    'this will prevent an infinite loop, as ExecuteMeasurement will call UpdateDevice if it thinks the response
                    'values (in the measurement string) are different from the TreeList
                    success = False

                Case "BR" 'baud change
                    'here we will check if BL is 0 or 1
                    comPort.SendString("*9900BL")
                    If comPort.Success = False Then
                        UpdateStatusMessageError("Tx error occurred checking BL value while updating " & Command & ": " & comPort.SerialErrorMessage)
                        clsGlobal.AppendToErrorLog("UpdateDevice(): Tx error occurred checking BL value while updating " & Command & ": " & comPort.SerialErrorMessage)
                        RestoreValueCellToCurrentParameterValue(Command)
                        comPort.DevID = currentID
                        UpdateDevice = False
                        Exit Try
                    End If
                    qresp = comPort.Get99CommandResponse("BL") 'get the response - should be BL=0 or BL=1
                    If qresp.Contains("BL=1") Then
                        UpdateStatusMessageError(Command.ToUpper & " not updated.  BL is set to 1, cannot update BR.")
                        clsGlobal.AppendToErrorLog("UpdateDevice(): " & Command.ToUpper & " not updated.  BL is set to 1, cannot update BR.")
                        RestoreValueCellToCurrentParameterValue(Command)
                        UpdateDevice = False
                        Exit Try
                    End If
                    'OK, BL is set to 0, so go ahead and and update BR 
                    ' this syntax (from CSS) works for BR singly, but BR must be done last of multiple updates, cannot come before BL
                    comPort.DevID = "99"
                    comPort.SendSimpleCommand(Command & "=" & newval)
                    If comPort.Success = False Then
                        UpdateStatusMessageError("Tx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                        clsGlobal.AppendToErrorLog("UpdateDevice(): Tx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                        RestoreValueCellToCurrentParameterValue(Command)
                        comPort.DevID = currentID
                        UpdateDevice = False
                        Exit Try
                    End If

                    qresp = comPort.Get99CommandResponse(Command) 'get the response - should be EW BR
                    If comPort.Success = True Then
                        ' The port is closed before its baud is changed and reopened afterwards,
                        ' so it runs at the new rate. The selected device, the registry copy and
                        ' the status bar are then all given the same new baud, so the next start
                        ' uses it too.
                        Dim newBaud As Integer = CInt(newval)
                        comPort.ClosePort()
                        comPort.Baud = newBaud
                        comPort.OpenPort()
                        UpdateCommandValueTable("BR", newval)
                        device.BaudRate = newval
                        frmDetectDevices.SaveSelectedDeviceInfoToRegistry()
                        ssBaud.Text = newval
                    End If

                Case "ID"
                    '"ID" is the only command that cannot be written using CSS
                    ' CSS uses the replacement rule for numeric values to shift values by 1.  IE, to store
                    ' "0" into ID register, you must send $01ID
                    ' Likewise to store 12 you must use $11ID
                    ' As we know, the register value will be 1 less than needed to issue this command.  
                    ' However...the ID will NOT process to 0 when doing typical $00 whois, it will respond with 00. 
                    ' the simplest solution was to use the same replacement accounting to read/write ID as CSR uses
                    ' this way, we could keep the value table the same, with valid ID values as 1 to 99.
                    ' ID is the only one that doesnt "line up" with the '99 syntax
                    ' The extra code here will adjust the CSS $1ID type command
                    ' to the actual register change / read commands

                    '****   ID's that start with 0 handled by VBNet spec.  If value is 07, VBNet will convert to 7 when storing
                    '****    numeric values entered by the user.
                    If CInt(newval) >= 1 And CInt(newval) <= 98 Then
                        ' The device stores ID one lower than the value entered, so an entry of 12
                        ' is sent as "*9911ID". D2 pads to two digits, so an entry of 1 is sent as
                        ' "*9900ID". Only 1 to 98 reach this branch. A non-numeric entry makes
                        ' CInt throw, and the Catch below reports it.
                        Dim decrement_newval As Integer = CInt(newval - 1)
                        tempstring = decrement_newval.ToString("D2")   ' "D2"  signifies to display # with 2 digits padding, so 1 becomes 01

                        comPort.SendString("*99" & tempstring & Command)
                        If comPort.Success = False Then
                            UpdateStatusMessageError("Tx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                            clsGlobal.AppendToErrorLog("UpdateDevice(): Tx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                            RestoreValueCellToCurrentParameterValue(Command)
                            UpdateDevice = False
                            Exit Try
                        End If

                        ' End stops the application right here, whatever the reply says. The
                        ' running session keeps its old ID, and the new ID is only picked up on
                        ' the next start.
                        qresp = comPort.Get99CommandResponse(Command) 'get the response - should be 99ID, eg 99ID=00 or 99ID=12

                        '*******      NOW....the user has requested a change of ID (default is 01, we set up to 02)
                        '*******             we have successfully written the ID to the device (default moved to 02   )
                        '*******             we have NOT updating our ID to 02
                        '*******             now...we close the program!
                        '*******             next time program is opened, we will use 02 as ID for this device
                        End
                    Else    'user entered invalid ID
                        RestoreValueCellToCurrentParameterValue(Command)
                        Exit Try
                    End If

                Case "MD"
                    If Not Integer.TryParse(newval, mdValue) Then
                        UpdateStatusMessageError("UpdateDevice():  Bad MD value: " & newval & "   MD value not updated.")
                        clsGlobal.AppendToErrorLog("UpdateDevice():  Bad MD value: " & newval & "   MD value not updated.")
                        RestoreValueCellToCurrentParameterValue(Command)
                        UpdateDevice = False
                        Exit Try
                    End If
                    ' Values 0 and 1 are written without a prompt. Anything above 1 needs a Yes,
                    ' and once written it ends the program through End.
                    If mdValue > 1 Then  'caution cannot go back into menu to calibrate
                        input1 = MsgBox("Program must end if MD is set to a value greater than zero.  OK to proceed?", MsgBoxStyle.YesNo)
                    End If
                    ' If the user declines, success is set to False. The cell goes back to its old
                    ' value and no reply is processed.
                    If mdValue <= 1 Or input1 = vbYes Then
                        comPort.SendWriteCommand("EZ", Command, newval)  'use CSR39 syntax
                        If comPort.Success = False Then
                            UpdateStatusMessageError("Tx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                            clsGlobal.AppendToErrorLog("UpdateDevice(): Tx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                            RestoreValueCellToCurrentParameterValue(Command)
                            UpdateDevice = False
                            Exit Try
                        End If
                        qresp = comPort.GetResponse() 'get the response - should be EZ CMD=newval
                        ' newval parsed as an integer above, so CDbl here gives the same
                        ' comparison as mdValue.
                        If CDbl(newval) > 1 Then
                            End
                        End If
                    Else
                        RestoreValueCellToCurrentParameterValue(Command)
                        success = False
                    End If

                Case "DO"   'format syntax of "display output" depends on whether MD=1 or MD=3
                    ' Only a DO entry of exactly "1" looks up MD. Any other value is written
                    ' without checking MD.
                    If newval = "1" Then
                        'if entry is 1 must verify if MD is 1 or 3
                        If Not QueryCommandValueTable("MD", param, IDhash, False) Then
                            RestoreValueCellToCurrentParameterValue(Command)
                            UpdateDevice = False
                            Exit Try
                        End If
                        If param = "1" Or param = "3" Then   'measurement data on rs232 port
                            If MsgBox("DQI 3 is not compatible with 715 display data on the RS-232 port." & vbCrLf & "Program must terminate if DO is set to 1" & vbCrLf & vbCrLf & "Set DO to 1 and terminate?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                ' The write is sent and the program ends, with no reply read and
                                ' no Success check.
                                comPort.SendWriteCommand("EW", Command, newval)
                                End
                            Else
                                'user said NO to ending application, so set DO back to its current value
                                RestoreValueCellToCurrentParameterValue(Command)
                                UpdateDevice = False
                                Exit Try
                            End If
                        Else     'MD is not 1 or 3
                            comPort.SendWriteCommand("EW", Command, newval)
                            If comPort.Success = False Then
                                UpdateStatusMessageError("Tx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                                clsGlobal.AppendToErrorLog("UpdateDevice(): Tx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                                RestoreValueCellToCurrentParameterValue(Command)
                                UpdateDevice = False
                                Exit Try
                            End If
                            qresp = comPort.GetResponse() 'get the response - should be EW DO=1
                        End If
                    Else     '***doesnt matter if MD is 1 or 3, since we are setting for text output
                        comPort.SendWriteCommand("EW", Command, newval)
                        If comPort.Success = False Then
                            UpdateStatusMessageError("Tx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                            clsGlobal.AppendToErrorLog("UpdateDevice(): Tx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                            RestoreValueCellToCurrentParameterValue(Command)
                            UpdateDevice = False
                            Exit Try
                        End If
                        qresp = comPort.GetResponse() 'get the response - should be EW DO=1
                    End If

                Case "FM"
                    ' If the TH lookup fails, ps becomes False and FM=1 is then allowed. FM=1 is
                    ' blocked only when TH was read and is not "0".
                    If Not QueryCommandValueTable("TH", param, IDhash, True) Then    'True indicates show error if any
                        ps = False
                    End If
                    If newval = "1" And param <> "0" And ps = True Then   'units must be psia
                        UpdateStatusMessageError("Cannot set FM=1 when TH>0")
                        clsGlobal.AppendToErrorLog("UpdateDevice(): Cannot set FM=1 when TH>0")
                        RestoreValueCellToCurrentParameterValue(Command)
                        UpdateDevice = False
                        Exit Try
                    End If
                    comPort.SendWriteCommand("EW", Command, newval)
                    If comPort.Success = False Then
                        UpdateStatusMessageError("Tx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                        clsGlobal.AppendToErrorLog("UpdateDevice(): Tx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                        RestoreValueCellToCurrentParameterValue(Command)
                        UpdateDevice = False
                        Exit Try
                    Else
                        qresp = comPort.GetResponse() 'get the response - should be DR FM=1
                    End If
                ' A change to any of these coefficient commands must be confirmed with OK first.
                ' Cancel leaves the device untouched and puts the old value back.
                Case "C1", "C2", "C3", "D1", "D2", "PA", "PM", "T1", "T2", "T3", "T4", "T5", "U0", "Y1", "Y2", "Y3"   ' coefficients, allow caution warning
                    If MsgBox("CAUTION:  Changing coefficient values affects measurement accuracy.   Are you sure you want to update " & Command & "?", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                        comPort.SendWriteCommand("EW", Command, newval)
                        If comPort.Success = False Then
                            UpdateStatusMessageError("Tx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                            clsGlobal.AppendToErrorLog("UpdateDevice(): Tx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                            RestoreValueCellToCurrentParameterValue(Command)
                            UpdateDevice = False
                            Exit Try
                        End If
                        qresp = comPort.GetResponse() 'get the response - should be EW XX=newval
                    Else
                        UpdateStatusMessageNoError(Command & " not updated")
                        RestoreValueCellToCurrentParameterValue(Command)
                        UpdateDevice = False
                        Exit Try
                    End If
                Case Else
                    comPort.SendWriteCommand("EW", Command, newval)
                    If comPort.Success = False Then
                        UpdateStatusMessageError("Tx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                        clsGlobal.AppendToErrorLog("UpdateDevice(): Tx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                        RestoreValueCellToCurrentParameterValue(Command)
                        UpdateDevice = False
                        Exit Try
                    End If
                    qresp = comPort.GetResponse() 'get the response - should be EW XX=newval
            End Select

            'Here we will put the response value into the value cell or flag an error
            If success = True Then
                If comPort.Success = True Then
                    If qresp <> "" Then
                        ' The reply must contain "=". Only the part after the first "=" is used,
                        ' so "EW XX=5" gives "5". A reply with no "=" throws, and the Catch
                        ' reports it.
                        response = qresp.Split("=")
                        ' The cell and the value table take the value the device echoed back,
                        ' before it is checked against what the user entered.
                        node.SetValue(3, (response(1).Trim))
                        UpdateCommandValueTable(Command, response(1).Trim)
                        If newval Is Nothing And response(1).Trim = "" Then
                            UpdateStatusMessageNoError(Command.ToUpper & " updated successfully.")
                        ElseIf Command = "TH" Then
                            ' A TH reply holding a comma is checked only on the part before the
                            ' first comma when it answers the EW write. For example, "12,34" is
                            ' compared as "12".
                            If response(1).Length >= 2 And response(1).IndexOf(",") >= 1 Then  'qresp=TH,NNNN,TTT or >TH,NNNN,TTT; Baud=NNNN, newval = TH,NNNN,TTT, oldval = TH,NNNN,TTT or ERROR (if invalid TH)
                                ' When newval itself holds a comma, the full reply minus ";>OK" is
                                ' compared, and newval is uppercased to match.
                                If newval.Contains(",") Then 'this means that this is the response to the query command in UpdateDevice, containing :error if any, okay lets look at the value now
                                    param = response(1).Trim
                                    param = param.Replace(";>OK", "")
                                    newval = newval.ToUpper

                                Else 'this means that this is the response to the update command (EW TH)
                                    param = response(1).Trim
                                    j = param.IndexOf(",")
                                    param = param.Substring(0, j)
                                End If
                                If response(1).Contains("ERROR") Then 'qresp part of update command error, bad TH
                                    UpdateStatusMessageError("Specified TH value is unattainable. Try a lower TH value or increase baud rate.")
                                Else
                                    If ValidateParameterUpdate(newval, param, oldval, True) Then
                                        UpdateStatusMessageNoError(Command.ToUpper & " updated successfully.")
                                    Else
                                        UpdateStatusMessageError("Error while updating " & Command.ToUpper & ".  Possible illegal value.")
                                        clsGlobal.AppendToErrorLog("UpdateDevice(): Error while updating " & Command.ToUpper & ".  Possible illegal value.")
                                    End If
                                End If
                            ElseIf response(1).Trim = "0" Then 'qresp = TH=0; Baud=NNNN, newval = 0, oldval = N
                                If ValidateParameterUpdate(newval, response(1).Trim, oldval, False) Then
                                    UpdateStatusMessageNoError(Command.ToUpper & " updated successfully.")
                                Else
                                    UpdateStatusMessageError("Error while updating " & Command.ToUpper & ".  Possible illegal value.")
                                    clsGlobal.AppendToErrorLog("UpdateDevice(): Error while updating " & Command.ToUpper & ".  Possible illegal value.")
                                End If
                            End If
                        Else
                            If ValidateParameterUpdate(newval.Trim, (response(1).Trim), oldval, False) Then  'this problem disappears when the $11ID etc write/read value discrepancy issue is fixed
                                UpdateStatusMessageNoError(Command.ToUpper & " updated successfully.")
                            Else
                                UpdateStatusMessageError("Error while updating " & Command.ToUpper & ".  Possible illegal value.")
                                clsGlobal.AppendToErrorLog("UpdateDevice(): Error while updating " & Command.ToUpper & ".  Possible illegal value.")
                            End If
                        End If
                    Else
                        UpdateStatusMessageError("Serial Rx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                        clsGlobal.AppendToErrorLog("UpdateDevice(): Serial Rx error occurred while updating " & Command & ": " & comPort.SerialErrorMessage)
                        RestoreValueCellToCurrentParameterValue(Command)
                    End If
                Else
                    UpdateStatusMessageError("Error while updating " & Command.ToUpper & ": " & comPort.SerialErrorMessage)
                    clsGlobal.AppendToErrorLog("UpdateDevice(): Error while updating " & Command.ToUpper & ": " & comPort.SerialErrorMessage)
                    RestoreValueCellToCurrentParameterValue(Command)
                End If
            End If

            'After updating TH/TL etc we will need to measure and put the new value in the value cell! - GT, GD will take care of themselves.
            Select Case Command
                ' These commands change values that are only seen after a fresh read. The status
                ' text and colour are saved and put back so the update result still shows after
                ' RefreshTreeList.
                Case "PI", "PR", "GD", "GT", "UN", "TH"
                    Dim msg As String
                    msg = ssMessage.Text
                    Dim col As Color = ssMessage.ForeColor

                    RefreshTreeList()
                    ssMessage.ForeColor = col
                    ssMessage.Text = msg
                Case Else
            End Select
            ' This restore is reached only when no Exit Try or exception was taken.
            comPort.DevID = currentID

        Catch ex As Exception
            MsgBox("UpdateDevice(): " & ex.Message)
            clsGlobal.AppendToErrorLog("UpdateDevice(): " & ex.Message)
            UpdateDevice = False
            If currentID IsNot Nothing Then
                comPort.DevID = currentID
            End If
        End Try
    End Function

    ''' <summary>
    ''' Puts the last known value for cmd from the command value table back into column 3 of the
    ''' current node, so a rejected edit does not stay on screen.
    ''' </summary>
    Private Sub RestoreValueCellToCurrentParameterValue(ByVal cmd As String)
        Dim oldval As String = ""

        Try
            ' The True/False result of this lookup is not checked; oldval is written to the cell
            ' whatever comes back.
            QueryCommandValueTable(cmd, oldval, "", False)
            node.SetValue(3, oldval)
        Catch ex As Exception
            MsgBox("RestoreValueCellToCurrentParameterValue(): " & ex.Message)
            clsGlobal.AppendToErrorLog("RestoreValueCellToCurrentParameterValue(): " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the parameter from the device and puts it into both the tree list and the value table,
    ''' so the two stay in step. On a read failure neither one is changed.
    ''' </summary>
    Private Sub UpdateTreeListAndTableWithCurrentParameterValue(ByVal command As String)
        'read the current parameter value, store in treelist, update value table
        Dim response As String

        Try
            response = comPort.GetParameter(command)
            If comPort.Success = True Then
                UpdateTreeListNodeValue(command, response)
                UpdateCommandValueTable(command, response.Trim)
            Else
                MsgBox("UpdateTreeListAndTableWithCurrentParameterValue():  Error getting " & command & " while updating " & command & ": " & comPort.SerialErrorMessage)
                clsGlobal.AppendToErrorLog("UpdateTreeListAndTableWithCurrentParameterValue():  Error getting " & command & " while updating " & command & ": " & comPort.SerialErrorMessage)
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox("UpdateTreeListAndTableWithCurrentParameterValue(): " & ex.Message)
            clsGlobal.AppendToErrorLog("UpdateTreeListAndTableWithCurrentParameterValue(): " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the database holds this command with a non-empty MenuItems entry. An
    ''' unknown command gives False.
    ''' </summary>
    Private Function MenuItemsAvailable(ByVal command As String) As Boolean
        Dim i As Integer

        Try
            MenuItemsAvailable = False
            ' The loop stops at the first entry for the command that has menu items.
            For i = 0 To db.Database.Commands.GetUpperBound(0)
                If db.Database.Commands(i).CommandName = command Then
                    If db.Database.Commands(i).MenuItems <> "" Then
                        MenuItemsAvailable = True
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox("MenuItemsAvailable(): " & ex.Message)
            clsGlobal.AppendToErrorLog("MenuItemsAvailable(): " & ex.Message)
            MenuItemsAvailable = False
        End Try
    End Function
#End Region

#Region "Tabs"
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Static keeps this value between calls of this handler only.
        Static cboSetups_SelectedIndex As Integer
        Try
            cboSetups_SelectedIndex = cboSetups.SelectedIndex

            'this will get rid of any texts that said to dont toggle tabs before finishing command without it, change to config tab 
            UpdateStatusMessageNoError("")

            'HERE WE STORE THE LAST SELECTED MEASUREMENT TYPE
            'WE DO THIS BECAUSE IF EITHER OF THE BELOW CONTROLS ARE CHANGED, THE SELECTED ITEM IS RESET
            'AND AN EVENT IS TRIGGERED
            'WE WANT GRAPHIC SELECTION TO PERSIST AMONGST DIFFERENT DEVICES AND BETWEEN TAB CHANGES
            'THE VARIABLE IS MODULE SCOPE. ALSO SEE BELOW WHERE WE RESTORE IT IF IT HAS BEEN CHANGED

            Select Case TabControl1.SelectedTab.Name
                Case "TabConfig"
                    ' lastTab stops the tree list being read again when the Config tab is selected
                    ' a second time in a row.
                    If lastTab IsNot TabConfig Then
                        ' configUnderway is True only while RefreshTreeList runs here.
                        configUnderway = True
                        RefreshTreeList()
                        configUnderway = False
                    End If
                    'enables save/restore items
                    MenuStrip1.Enabled = True
                Case "TabNumeric"
                    'disables save/restore
                    MenuStrip1.Enabled = False
                    ' The numeric tab is set up only when coming from another tab.
                    If lastTab IsNot TabNumeric Then
                        SetUpNumericTab(device.DeviceType)
                        'refreshes each time a tab for data refreshes
                        'unless its returning to the last tab
                    End If
                Case "TabGraphic"
                    'disables save/restore
                    MenuStrip1.Enabled = False
                    'set up the graphic tab combo boxes for user instructions/selections
                    Dim cbo As COMBOBOX
                    cbo = cboMeasurementType
                    ' The list is rebuilt each time in a fixed order, so a saved index points to
                    ' the same item on every device. Pressure is always 0 and Temperature period
                    ' is always 3.
                    cbo.Items.Clear()
                    'this needs to remain static so that the index works for all devices
                    'valid options are independent of what device we have attached currently.
                    cbo.Items.Add("Pressure")
                    cbo.Items.Add("Sensor temperature")
                    cbo.Items.Add("Pressure period")
                    cbo.Items.Add("Temperature period")

                    'only DQMET4 and DQMET4A have relative humidity and air temperature measurements
                    'if device is 625 or 720 then we dont add these options
                    If device.DeviceType = "MET4" Or device.DeviceType = "MET4A" Then
                        cbo.Items.Add("Air temperature")
                        cbo.Items.Add("Relative humidity")
                    End If

                    'before this restore code is called, the component code default maybe kicks in
                    If cboMeasurementTypeIndex >= 0 And cboMeasurementTypeIndex <= cbo.Items.Count - 1 Then
                        cbo.Text = cbo.Items(cboMeasurementTypeIndex).ToString
                    End If
                    cbo = Nothing
                    '2 possibilities
                    'From another tab
                    'from another graphic window


                    'sets up the graphic tab screen with relevant device info
                    frmGraphicOptions.ConfigureGraph()
            End Select
            ' lastTab is updated only when the handler finishes without an exception.
            lastTab = TabControl1.SelectedTab
        Catch ex As Exception
            MsgBox("TabControl1_SelectedIndexChanged(): " & ex.Message)
            clsGlobal.AppendToErrorLog("TabControl1_SelectedIndexChanged(): " & ex.Message)
        End Try
    End Sub
#End Region

#Region "Status messages"
    ''' <summary>
    ''' Black text marks a normal message. Refresh repaints the strip straight away, so the message
    ''' shows even while a blocking serial call follows.
    ''' </summary>
    Private Sub UpdateStatusMessageNoError(ByVal msg As String)
        ssMessage.ForeColor = Color.Black
        ssMessage.Text = msg
        StatusStrip1.Refresh()
    End Sub

    ''' <summary>
    ''' Red text marks a failure. Refresh is needed for the same reason as in
    ''' UpdateStatusMessageNoError.
    ''' </summary>
    Private Sub UpdateStatusMessageError(ByVal msg As String)
        ssMessage.ForeColor = Color.Red
        ssMessage.Text = msg
        StatusStrip1.Refresh()
    End Sub
#End Region

#Region "TreeList"
    ''' <summary>
    ''' Searches only the top-level nodes and sets column 3 on the first one whose column 0 matches.
    ''' Returns False if there is no match.
    ''' </summary>
    Private Function UpdateTreeListNodeValue(ByVal command As String, ByVal value As String) As Boolean
        Dim i As Integer

        Try
            UpdateTreeListNodeValue = False
            For i = 0 To TreeList1.Nodes.Count - 1
                If TreeList1.Nodes.Item(i).GetValue(0) = command Then
                    TreeList1.Nodes.Item(i).SetValue(3, value)
                    UpdateTreeListNodeValue = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox("UpdateTreeListNodeValue(): " & ex.Message)
            clsGlobal.AppendToErrorLog("UpdateTreeListNodeValue(): " & ex.Message)
            UpdateTreeListNodeValue = False
        End Try
    End Function
#End Region


End Class
