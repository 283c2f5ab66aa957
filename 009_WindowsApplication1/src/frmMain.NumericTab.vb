' Serves the Numeric tab of the main form: it lays out the reading labels for the connected device
' type, fills the unit labels from the device's CommandValue entries, and runs a repeating
' measurement loop that shows each reading as it arrives. SetUpNumericTab positions and shows the
' labels and calls GetUnitLabels; btnNumericStart_Click then loops until btnNumericStop_Click sets
' abortNumeric, or until an error occurs. The numericUnderway flag is set when the loop starts and
' cleared by NumericTabUIToIdle, and TabControl1_Selecting reads it to block tab changes while a
' run is active. Every failure is shown in a message box and also appended to the error log.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Form Level Declarations"
#End Region 'Form Level Declarations

#Region "Utility"

    '******************************************************************************************************
    ' Purpose:                  This function reads the UN, UM, and TU values from the CommandValue table
    '                               and converts them to the unit labels that are used by the app.
    ' Inputs:                   pressureUnit - Receives the pressure unit label.
    '                           sensorTempUnit - Receives the sensor temperature unit label.
    '******************************************************************************************************
    ''' <summary>
    ''' Gets labels from the device for use in the program instead of labels in code.
    ''' </summary>
    ''' <param name="pressureUnit">Label value returned to calling procedure.</param>
    ''' <param name="sensorTempUnit">Label value returned to calling procedure.</param>
    ''' <returns>True or False as to whether the function was successful.</returns>
    ''' <remarks>Reads values from the CommandValue table and sets labels in the app for the values (like "°C").
    ''' LITS-VALIDATION-13.</remarks>
    Private Function GetUnitLabels(ByRef pressureUnit As String, ByRef sensorTempUnit As String) As Boolean

        ' Receives any error text from QueryCommandValueTable; only the "bad value" branches put
        ' it in their messages, while read failures report comPort.SerialErrorMessage instead.
        Dim response As String = ""
        Dim result As String = ""

        Try

            ' Clears both outputs first, so a caller that gets False back never keeps labels left
            ' over from an earlier call, even when the failure comes after only one unit has been
            ' read.
            pressureUnit = ""
            sensorTempUnit = ""

            ' UN picks the pressure unit. An empty result counts as a read failure, and any
            ' non-empty value outside "0" to "8" counts as a bad value; both end the function with
            ' False.
            QueryCommandValueTable("UN", result, response, False)
            If result <> "" Then
                ' Codes 1 to 8 map to fixed labels. For example, UN = "3" gives "bar" with no
                ' further device query, while UN = "0" reads the label text itself from UM.
                Select Case result
                    Case "0"
                        ' Reuses result, so the UN code is overwritten by the UM text. Whatever UM
                        ' returns becomes the pressure label exactly as received.
                        QueryCommandValueTable("UM", result, response, False)
                        If result <> "" Then
                            pressureUnit = result
                        Else
                            MsgBox("GetUnitLabels() - Error while reading UM value: " & comPort.SerialErrorMessage)
                            clsGlobal.AppendToErrorLog("GetUnitLabels() - Error while reading UM value: " & comPort.SerialErrorMessage)
                            Return False
                        End If
                    Case "1"
                        pressureUnit = "psi"
                    Case "2"
                        pressureUnit = "hPa"
                    Case "3"
                        pressureUnit = "bar"
                    Case "4"
                        pressureUnit = "kPa"
                    Case "5"
                        pressureUnit = "MPa"
                    Case "6"
                        pressureUnit = "in Hg"
                    Case "7"
                        pressureUnit = "mm Hg"
                    Case "8"
                        pressureUnit = "m H2O"
                    ' Any other UN code, such as "9", leaves pressureUnit empty and returns False
                    ' before TU is read, so the temperature unit is never fetched in that case.
                    Case Else
                        MsgBox("GetUnitLabels() - Bad value received while reading UN value: " & response)
                        clsGlobal.AppendToErrorLog("GetUnitLabels() - Bad value received while reading UN value: " & response)
                        Return False
                End Select
            Else

                'No Data was retrieved from response string
                MsgBox("GetUnitLabels() - Error while reading UN value: " & comPort.SerialErrorMessage)
                clsGlobal.AppendToErrorLog("GetUnitLabels() - Error while reading UN value: " & comPort.SerialErrorMessage)
                Return False
            End If


            ' TU is queried only once the pressure unit has been resolved. "0" gives °C, "1" gives
            ' °F, and anything else fails.
            QueryCommandValueTable("TU", result, response, False)
            If result <> "" Then
                Select Case result
                    Case "0"
                        sensorTempUnit = "°C"
                    Case "1"
                        sensorTempUnit = "°F"
                    Case Else
                        MsgBox("GetUnitLabels() - Bad value received while reading TU value: " & response)
                        clsGlobal.AppendToErrorLog("GetUnitLabels() - Bad value received while reading TU value: " & response)
                        Return False
                End Select
            Else

                'No Data was retrieved from response string
                MsgBox("GetUnitLabels() - Error while reading TU value: " & comPort.SerialErrorMessage)
                clsGlobal.AppendToErrorLog("GetUnitLabels() - Error while reading TU value: " & comPort.SerialErrorMessage)
                Return False

            End If

            ' Reaching this line means both outputs hold non-empty labels.
            Return True

        Catch ex As Exception
            ' An unexpected exception is reported and logged under the function name and turned
            ' into False, so callers never see it thrown.
            MsgBox("GetUnitLabels(): " & ex.Message)
            clsGlobal.AppendToErrorLog("GetUnitLabels(): " & ex.Message)
            Return False
        End Try

    End Function

#End Region 'Utility

#Region "Calibration Tab"
#End Region 'Calibration Tab

#Region "Numeric Tab"

    '****************************************************************************************************
    ' Purpose:                  start device on Numeric tab
    ' Inputs:                   None.
    ' Outputs:                  None.
    ' Dependencies:             device, comPort, clsGlobal.AppendToErrorLog(), The tab APIs.
    ' Restrictions/Limitations: None.
    ' Revision history:         None.
    '****************************************************************************************************
    ''' <summary>
    ''' Starts and runs the device and displays the data (temperature, period,
    ''' pressure) on the form.  LITS-VALIDATION-11.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnNumericStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNumericStart.Click

        Dim errInfo As String = ""
        ' Set when either XM or FM reads back "1". It turns on a minimum 200 ms step time for the
        ' four main readings.
        Dim fastMode As Boolean = False
        Dim result As String = ""
        ' Gray marks the label whose reading is in progress. The second colour, black despite its
        ' name, is restored once the reading returns.
        Dim COLOR_DARK_GRAY As Color = Color.SlateGray
        Dim COLOR_DARK_GREEN As Color = Color.Black
        Dim mnValue As String = ""
        ' These hold the integer PI, TI and OI values from the CommandValue table. They are
        ' combined into the timeout given to every P and Q measurement.
        Dim sitoPi As Integer
        Dim sitoTi As Integer
        Dim sitoOi As Integer
        Dim minPiTiOiPlusOverhead As Integer
        Dim ex As Exception

        Try

            ' Locks the form into the running state before any device traffic. Only Stop stays
            ' usable, and every exit path below goes through NumericTabUIToIdle to undo this.
            btnNumericStart.Enabled = False
            btnNumericStop.Enabled = True
            btnReturnToStartup_Numeric.Enabled = False
            ' Clears any Stop request left over from the previous run. Without this the loop would
            ' end after its first reading.
            abortNumeric = False
            ' While this is True, TabControl1_Selecting cancels every tab change.
            numericUnderway = True

            lblPressure.Text = ""
            lblSensorTemp.Text = ""
            lblPressurePeriod.Text = ""
            lblTempPeriod.Text = ""
            lblAirTemp.Text = ""
            lblRH.Text = ""
            lblFanSpeed.Text = ""
            lblFanStatus.Text = ""
            ' Lets the cleared labels repaint before the first, possibly slow, device query.
            TNPUtil.DoEvents()

            ' PI and TI are both required. An empty result stops the run silently here, and any
            ' message is left to QueryCommandValueTable; a value that fails to parse as an integer
            ' is reported and logged.
            QueryCommandValueTable("PI", result, errInfo, False)
            If result = "" Then
                NumericTabUIToIdle()
                Exit Sub
            End If

            If Not Integer.TryParse(result, sitoPi) Then
                MsgBox("btnNumericStart_Click() - Bad PI value in CommandValue table: " & errInfo)
                clsGlobal.AppendToErrorLog("btnNumericStart_Click() - Bad PI value in CommandValue table: " & errInfo)
                NumericTabUIToIdle()
                Exit Sub
            End If

            QueryCommandValueTable("TI", result, errInfo, False)
            If result = "" Then
                NumericTabUIToIdle()
                Exit Sub
            End If

            If Not Integer.TryParse(result, sitoTi) Then
                MsgBox("btnNumericStart_Click() - Bad TI value in CommandValue table: " & errInfo)
                clsGlobal.AppendToErrorLog("btnNumericStart_Click() - Bad TI value in CommandValue table: " & errInfo)
                NumericTabUIToIdle()
                Exit Sub
            End If

            ' OI is optional. Both a missing value and a value that fails to parse fall back to 1,
            ' which selects the summing branch below; only a parse failure is reported.
            QueryCommandValueTable("OI", result, errInfo, True)
            If result = "" Then
                sitoOi = 1
            Else
                If Not Integer.TryParse(result, sitoOi) Then
                    MsgBox("btnNumericStart_Click() - Bad OI value in CommandValue table: " & errInfo)
                    clsGlobal.AppendToErrorLog("btnNumericStart_Click() - Bad OI value in CommandValue table: " & errInfo)
                    sitoOi = 1
                End If
            End If

            ' With OI = 0 the longer interval plus 2000 ms is used, otherwise the sum plus 2000
            ' ms. For example, PI = 1000 and TI = 1500 give 3500 ms when OI = 0 and 4500 ms when
            ' OI = 1.
            If sitoOi = 0 Then
                minPiTiOiPlusOverhead = Math.Max(sitoPi, sitoTi) + 2000
            Else
                minPiTiOiPlusOverhead = sitoPi + sitoTi + 2000
            End If

            ' XM and FM are checked independently and either one can switch fast mode on. A
            ' missing or different value leaves fastMode False.
            QueryCommandValueTable("XM", result, errInfo, True)
            If result = "1" Then
                fastMode = True
            End If

            QueryCommandValueTable("FM", result, errInfo, True)
            If result = "1" Then
                fastMode = True
            End If

            QueryCommandValueTable("MN", mnValue, errInfo, True)

            ' Each pass reads P3, Q3, P1 and Q1 in that order. MET4 and MET4A devices then also
            ' read TT and RH, and MET4A alone also reads FR and FS. A Stop request is checked
            ' after every reading, so a pass can end part-way through.
            Do

                ' Marks the start of this step. The fast-mode wait below measures its 200 ms floor
                ' from this timestamp.
                Dim startTime As DateTime = Date.Now
                Dim initialTimeTicks As Long = startTime.Ticks

                lblPressure.ForeColor = COLOR_DARK_GRAY
                lblPressure.Refresh()

                ' The timeout and measurement type are set before every TakeMeasurement call,
                ' because the same comPort object carries both settings between calls.
                comPort.MeasurementTimeoutMs = minPiTiOiPlusOverhead
                comPort.MeasurementType = "P3"
                result = comPort.TakeMeasurement()

                ' DateTime ticks are 100 ns each, so 2000000 ticks is 200 ms. The step is padded
                ' with DoEvents until 200 ms have passed since its start, which also keeps the
                ' form responsive; if the reading already took longer, the loop body runs only
                ' once.
                If fastMode Then
                    Do
                        Application.DoEvents()
                        startTime = Date.Now
                    Loop While startTime.Ticks - initialTimeTicks < 2000000
                End If

                lblPressure.ForeColor = COLOR_DARK_GREEN

                ' comPort.Success decides whether the returned text is shown. Any failed reading
                ' ends the whole run after the error is reported and the UI is returned to idle.
                If comPort.Success Then
                    lblPressure.Text = result
                    lblPressure.Refresh()
                Else
                    MsgBox("btnNumericStart_Click() - Error while sending P3: " & comPort.SerialErrorMessage)
                    clsGlobal.AppendToErrorLog("btnNumericStart_Click() - Error while sending P3: " & comPort.SerialErrorMessage)
                    NumericTabUIToIdle()
                    Exit Sub
                End If

                ' abortNumeric can only change while a DoEvents call processes the Stop click, so
                ' a click takes effect at the first check after such a call.
                If abortNumeric Then
                    Exit Do
                End If

                ' The step clock is reset for each reading, so the 200 ms floor applies to each
                ' measurement separately and not to the whole pass.
                startTime = Date.Now
                initialTimeTicks = startTime.Ticks

                lblSensorTemp.ForeColor = COLOR_DARK_GRAY
                lblSensorTemp.Refresh()

                comPort.MeasurementTimeoutMs = minPiTiOiPlusOverhead
                comPort.MeasurementType = "Q3"
                result = comPort.TakeMeasurement()

                If fastMode Then
                    Do
                        Application.DoEvents()
                        startTime = Date.Now
                    Loop While startTime.Ticks - initialTimeTicks < 2000000
                End If

                lblSensorTemp.ForeColor = COLOR_DARK_GREEN

                If comPort.Success Then
                    lblSensorTemp.Text = result
                    lblSensorTemp.Refresh()
                Else
                    MsgBox("btnNumericStart_Click() - Error while sending Q3: " & comPort.SerialErrorMessage)
                    clsGlobal.AppendToErrorLog("btnNumericStart_Click() - Error while sending Q3: " & comPort.SerialErrorMessage)
                    NumericTabUIToIdle()
                    Exit Sub
                End If

                ' Processes pending clicks, including Stop, before the abort check.
                Application.DoEvents()

                If abortNumeric Then
                    Exit Do
                End If

                startTime = Date.Now
                initialTimeTicks = startTime.Ticks

                lblPressurePeriod.ForeColor = COLOR_DARK_GRAY
                lblPressurePeriod.Refresh()

                comPort.MeasurementTimeoutMs = minPiTiOiPlusOverhead
                comPort.MeasurementType = "P1"
                result = comPort.TakeMeasurement()

                If fastMode Then
                    Do
                        Application.DoEvents()
                        startTime = Date.Now
                    Loop While startTime.Ticks - initialTimeTicks < 2000000
                End If

                lblPressurePeriod.ForeColor = COLOR_DARK_GREEN

                If comPort.Success Then
                    lblPressurePeriod.Text = result
                    lblPressurePeriod.Refresh()
                Else
                    MsgBox("btnNumericStart_Click() - Error while sending P1: " & comPort.SerialErrorMessage)
                    clsGlobal.AppendToErrorLog("btnNumericStart_Click() - Error while sending P1: " & comPort.SerialErrorMessage)
                    NumericTabUIToIdle()
                    Exit Sub
                End If

                Application.DoEvents()

                If abortNumeric Then
                    Exit Do
                End If

                startTime = Date.Now
                initialTimeTicks = startTime.Ticks

                lblTempPeriod.ForeColor = COLOR_DARK_GRAY
                lblTempPeriod.Refresh()

                comPort.MeasurementTimeoutMs = minPiTiOiPlusOverhead
                comPort.MeasurementType = "Q1"
                result = comPort.TakeMeasurement()

                If fastMode Then
                    Do
                        Application.DoEvents()
                        startTime = Date.Now
                    Loop While startTime.Ticks - initialTimeTicks < 2000000
                End If

                lblTempPeriod.ForeColor = COLOR_DARK_GREEN

                If comPort.Success Then
                    lblTempPeriod.Text = result
                    lblTempPeriod.Refresh()
                Else
                    MsgBox("btnNumericStart_Click() - Error while sending Q1: " & comPort.SerialErrorMessage)
                    clsGlobal.AppendToErrorLog("btnNumericStart_Click() - Error while sending Q1: " & comPort.SerialErrorMessage)
                    NumericTabUIToIdle()
                    Exit Sub
                End If

                Application.DoEvents()

                If abortNumeric Then
                    Exit Do
                End If

                ' The extra readings are decided by device.DeviceType on every pass. The labels
                ' they fill are made visible by SetUpNumericTab only for the same two types.
                If device.DeviceType = "MET4" Or device.DeviceType = "MET4A" Then
                    startTime = Date.Now
                    initialTimeTicks = startTime.Ticks

                    lblAirTemp.ForeColor = COLOR_DARK_GRAY
                    lblAirTemp.Refresh()

                    ' The air and humidity readings use a fixed 3000 ms timeout instead of the
                    ' PI/TI-based value.
                    comPort.MeasurementTimeoutMs = 3000
                    comPort.MeasurementType = "TT"
                    result = comPort.TakeMeasurement()

                    ' This 200 ms floor applies to every TT, RH, FR and FS reading, whether or not
                    ' fast mode is on.
                    Do
                        Application.DoEvents()
                        startTime = Date.Now
                    Loop While startTime.Ticks - initialTimeTicks < 2000000

                    lblAirTemp.ForeColor = COLOR_DARK_GREEN

                    If comPort.Success Then
                        lblAirTemp.Text = result
                        lblAirTemp.Refresh()
                    Else
                        MsgBox("btnNumericStart_Click() - Error while sending TT: " & comPort.SerialErrorMessage)
                        clsGlobal.AppendToErrorLog("btnNumericStart_Click() - Error while sending TT: " & comPort.SerialErrorMessage)
                        NumericTabUIToIdle()
                        Exit Sub
                    End If

                    Application.DoEvents()

                    If abortNumeric Then
                        Exit Do
                    End If

                    startTime = Date.Now
                    initialTimeTicks = startTime.Ticks

                    lblRH.ForeColor = COLOR_DARK_GRAY
                    lblRH.Refresh()

                    comPort.MeasurementTimeoutMs = 3000
                    comPort.MeasurementType = "RH"
                    result = comPort.TakeMeasurement()

                    Do
                        Application.DoEvents()
                        startTime = Date.Now
                    Loop While startTime.Ticks - initialTimeTicks < 2000000

                    lblRH.ForeColor = COLOR_DARK_GREEN

                    If comPort.Success Then
                        lblRH.Text = result
                        lblRH.Refresh()
                    Else
                        MsgBox("btnNumericStart_Click() - Error while sending RH: " & comPort.SerialErrorMessage)
                        clsGlobal.AppendToErrorLog("btnNumericStart_Click() - Error while sending RH: " & comPort.SerialErrorMessage)
                        NumericTabUIToIdle()
                        Exit Sub
                    End If

                    Application.DoEvents()

                    If abortNumeric Then
                        Exit Do
                    End If

                    ' Fan readings come through GetParameter instead of TakeMeasurement, so
                    ' MeasurementType and the timeout are not set for them. comPort.Success is
                    ' still checked afterwards.
                    If device.DeviceType = "MET4A" Then
                        startTime = Date.Now
                        initialTimeTicks = startTime.Ticks

                        lblFanSpeed.ForeColor = COLOR_DARK_GRAY
                        lblFanSpeed.Refresh()

                        result = comPort.GetParameter("FR")

                        Do
                            Application.DoEvents()
                            startTime = Date.Now
                        Loop While startTime.Ticks - initialTimeTicks < 2000000

                        lblFanSpeed.ForeColor = COLOR_DARK_GREEN

                        If comPort.Success Then
                            lblFanSpeed.Text = result
                            lblFanSpeed.Refresh()
                        Else
                            MsgBox("btnNumericStart_Click() - Error while sending FR: " & comPort.SerialErrorMessage)
                            clsGlobal.AppendToErrorLog("btnNumericStart_Click() - Error while sending FR: " & comPort.SerialErrorMessage)
                            NumericTabUIToIdle()
                            Exit Sub
                        End If

                        Application.DoEvents()

                        If abortNumeric Then
                            Exit Do
                        End If

                        startTime = Date.Now
                        initialTimeTicks = startTime.Ticks

                        lblFanStatus.ForeColor = COLOR_DARK_GRAY
                        lblFanStatus.Refresh()

                        result = comPort.GetParameter("FS")

                        Do
                            Application.DoEvents()
                            startTime = Date.Now
                        Loop While startTime.Ticks - initialTimeTicks < 2000000

                        lblFanStatus.ForeColor = COLOR_DARK_GREEN

                        If comPort.Success Then

                            ' Only "1" shows Fan OK. Every other successful reply, including an
                            ' empty one, shows Fan Slow.
                            If result = "1" Then
                                lblFanStatus.Text = "Fan OK"
                            Else
                                lblFanStatus.Text = "Fan Slow"
                            End If
                            lblFanStatus.Refresh()
                        Else
                            MsgBox("btnNumericStart_Click() - Error while sending FS: " & comPort.SerialErrorMessage)
                            clsGlobal.AppendToErrorLog("btnNumericStart_Click() - Error while sending FS: " & comPort.SerialErrorMessage)
                            NumericTabUIToIdle()
                            Exit Sub
                        End If

                        Application.DoEvents()

                        If abortNumeric Then
                            Exit Do
                        End If
                    End If
                End If
            Loop While Not abortNumeric

            'Finished
            NumericTabUIToIdle()

        Catch ex
            ' Reports the exception and returns the UI to idle, so the buttons and numericUnderway
            ' are restored after an unexpected error as well.
            MsgBox("btnNumericStart_Click(): " & ex.Message)
            clsGlobal.AppendToErrorLog("btnNumericStart_Click(): " & ex.Message)
            NumericTabUIToIdle()
        End Try

    End Sub

    '****************************************************************************************************
    ' Purpose:                  stop device on Numeric tab
    ' Inputs:                   None.
    ' Outputs:                  None.
    ' Dependencies:             abortNumeric, which btnNumericStart_Click() checks.
    ' Restrictions/Limitations: None.
    ' Revision history:         None.
    '****************************************************************************************************
    ''' <summary>Stops the device and returns to the idle state of the Numeric tab.</summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnNumericStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNumericStop.Click

        ' Only raises the flag; the running loop in btnNumericStart_Click ends at its next abort
        ' check and then restores the UI itself.
        abortNumeric = True

    End Sub

    '****************************************************************************************************
    ' Purpose:                  Sets the UI on the Numeric tab to the idle state
    ' Inputs:                   None.
    ' Outputs:                  None.
    ' Dependencies:             This sub is called from:
    '                               btnNumericStart_Click().
    '****************************************************************************************************
    ''' <summary>
    ''' Sets the UI on the Numeric tab to the idle state
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub NumericTabUIToIdle()

        ' Reverses the locks set at the start of a run. Start becomes usable and takes focus
        ' again, and Stop is disabled.
        btnNumericStart.Enabled = True
        btnNumericStop.Enabled = False
        btnReturnToStartup_Numeric.Enabled = True
        btnNumericStart.Focus()
        ' Clearing this lets TabControl1_Selecting allow tab changes again.
        numericUnderway = False

    End Sub

#End Region 'Numeric Tab

#Region "Tab API(s)"

    '******************************************************************************************************
    ' Purpose:                  Disables tab changing when activty is underway (a test for instance).
    ' Inputs:                   None.
    ' Outputs:                  None.
    ' Dependencies:             TabControl1, all underway variables(s).
    ' Restrictions/Limitations: None.
    ' Revision history:         None.
    '******************************************************************************************************
    ''' <summary>
    ''' Disables tab changing when activty is underway (a test for instance).
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TabControl1_Selecting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles TabControl1.Selecting

        ' While any of the three underway flags is set, the tab switch is cancelled with a beep,
        ' so the user stays on the tab that is running.
        If numericUnderway Or configUnderway Or graphicUnderway Then
            Beep()
            e.Cancel = True
        End If

    End Sub

    '******************************************************************************************************
    ' Purpose:                  This function performs initialization and UI setup for the Numeric tab.
    ' Inputs:                   deviceType - A text value containing the device type.
    ' Outputs:                  None.
    ' Dependencies:             pnlNumeric, TS value in the CommandValue table, unit labels, and all
    '                               objects that need positioning.
    ' Restrictions/Limitations: None.
    ' Revision history:         None.
    '******************************************************************************************************
    ''' <summary>
    ''' Perform initialization and UI setup for the Numeric
    ''' tab. 
    ''' </summary>
    ''' <param name="deviceType">Value is stored in the Device table in the database.  An example is "MET4A".</param>
    ''' <remarks>Sets the UI for the numeric tab depending on the device type.</remarks>

    Private Sub SetUpNumericTab(ByVal deviceType As String)

        ' Horizontal gap, in pixels, between the right edge of a value label and its unit label.
        Const leftOffset As Integer = 15
        Const wideWidth As Integer = 340
        ' The TS = 1 branch uses narrowWidth (575) together with a left shift of wideLeft minus
        ' narrowLeft. The other branch uses wideWidth (340) with no shift.
        Const narrowWidth As Integer = 575
        Const wideLeft As Integer = 338
        Const narrowLeft As Integer = 203

        Dim labelWidth As Integer
        Dim leftAdjust As Integer
        Dim tempString As String = ""
        Dim errString As String = ""
        Dim showErrors As Boolean = False
        Dim ex As Exception

        Try

            ' The panel is hidden while its labels are moved and resized, and is shown again only
            ' at the end of the try block. An exception therefore leaves it hidden.
            pnlNumeric.Visible = False

            lblPressure.Text = ""
            lblSensorTemp.Text = ""
            lblPressurePeriod.Text = ""
            lblTempPeriod.Text = ""
            lblAirTemp.Text = ""
            lblRH.Text = ""
            lblFanSpeed.Text = ""
            lblFanStatus.Text = ""

            ' MET4 and MET4A get the tall layout with eight rows, starting at y = 20, and ignore
            ' TS. All other device types get the four-row layout from y = 100, shaped by TS.
            If deviceType = "MET4" Or deviceType = "MET4A" Then

                ' Only the four extra value labels get a fixed width here. The pressure and
                ' temperature rows keep whatever width they already have, and their unit positions
                ' follow it.
                lblAirTemp.Width = 170
                lblRH.Width = 170
                lblFanSpeed.Width = 170
                lblFanStatus.Width = 170

                lblPressureLabel.Location = New Point(150, 20)
                lblPressure.Location = New Point(338, 20)
                ' Each unit label is placed just right of its value label. For example, an air
                ' temperature label at x = 338 with width 170 puts its unit at 338 + 170 + 15 =
                ' 523.
                lblPressureUnit.Location = New Point(lblPressure.Location.X + lblPressure.Width + leftOffset, 20)

                lblSensorTempLabel.Location = New Point(150, 60)
                lblSensorTemp.Location = New Point(338, 60)
                lblSensorTempUnit.Location = New Point(lblSensorTemp.Location.X + lblSensorTemp.Width + leftOffset, 60)

                lblPressurePeriodLabel.Location = New Point(150, 120)
                lblPressurePeriod.Location = New Point(338, 120)
                lblPressurePeriodUnit.Location = New Point(lblPressurePeriod.Location.X + lblPressurePeriod.Width + leftOffset, 120)

                lblTempPeriodLabel.Location = New Point(150, 160)
                lblTempPeriod.Location = New Point(338, 160)
                lblTempPeriodUnit.Location = New Point(lblTempPeriod.Location.X + lblTempPeriod.Width + leftOffset, 160)

                lblAirTempLabel.Location = New Point(150, 220)
                lblAirTemp.Location = New Point(338, 220)
                lblAirTempUnit.Location = New Point(lblAirTemp.Location.X + lblAirTemp.Width + leftOffset, 220)

                lblRHLabel.Location = New Point(150, 260)
                lblRH.Location = New Point(338, 260)
                lblRHUnit.Location = New Point(lblRH.Location.X + lblRH.Width + leftOffset, 260)

                lblFanSpeedLabel.Location = New Point(150, 320)
                lblFanSpeed.Location = New Point(338, 320)
                lblFanSpeedUnit.Location = New Point(lblFanSpeed.Location.X + lblFanSpeed.Width + leftOffset, 320)

                lblFanStatusLabel.Location = New Point(150, 360)
                lblFanStatus.Location = New Point(338, 360)

                btnNumericStart.Location = New Point(332, 440)
                btnNumericStop.Location = New Point(475, 440)

                lblAirTempLabel.Visible = True
                lblAirTemp.Visible = True
                lblAirTempUnit.Visible = True
                lblRHLabel.Visible = True
                lblRH.Visible = True
                lblRHUnit.Visible = True

                ' Within the tall layout, the two fan rows are shown only for MET4A. MET4 keeps
                ' their positions but hides them.
                If deviceType = "MET4A" Then
                    lblFanSpeedLabel.Visible = True
                    lblFanSpeed.Visible = True
                    lblFanSpeedUnit.Visible = True
                    lblFanStatusLabel.Visible = True
                    lblFanStatus.Visible = True
                Else
                    lblFanSpeedLabel.Visible = False
                    lblFanSpeed.Visible = False
                    lblFanSpeedUnit.Visible = False
                    lblFanStatusLabel.Visible = False
                    lblFanStatus.Visible = False
                End If


            Else

                'TS=ALL,To enable or disable device TableSampler, 0:disable, 1:enable
                QueryCommandValueTable("TS", tempString, errString, True)

                ' Only the exact value "1" selects the wider layout. A missing value or any other
                ' text selects the standard one.
                If tempString = "1" Then
                    'table sampler enabled
                    labelWidth = narrowWidth
                    ' -(338 - 203) = -135. This moves every row label from x = 150 to 15 and every
                    ' value from 338 to 203, so with width 575 each unit lands at 203 + 575 + 15 =
                    ' 793. With TS off, the unit sits at 338 + 340 + 15 = 693.
                    leftAdjust = -(wideLeft - narrowLeft)
                Else
                    'table sampler disabled
                    labelWidth = wideWidth
                    leftAdjust = 0
                End If

                lblPressure.Width = labelWidth
                lblSensorTemp.Width = labelWidth
                lblPressurePeriod.Width = labelWidth
                lblTempPeriod.Width = labelWidth

                lblPressureLabel.Location = New Point(150 + leftAdjust, 100)
                lblPressure.Location = New Point(338 + leftAdjust, 100)
                lblPressureUnit.Location = New Point(lblPressure.Location.X + lblPressure.Width + leftOffset, 100)

                lblSensorTempLabel.Location = New Point(150 + leftAdjust, 140)
                lblSensorTemp.Location = New Point(338 + leftAdjust, 140)
                lblSensorTempUnit.Location = New Point(lblSensorTemp.Location.X + lblSensorTemp.Width + leftOffset, 140)

                lblPressurePeriodLabel.Location = New Point(150 + leftAdjust, 210)
                lblPressurePeriod.Location = New Point(338 + leftAdjust, 210)
                lblPressurePeriodUnit.Location = New Point(lblPressurePeriod.Location.X + lblPressurePeriod.Width + leftOffset, 210)

                lblTempPeriodLabel.Location = New Point(150 + leftAdjust, 250)
                lblTempPeriod.Location = New Point(338 + leftAdjust, 250)
                lblTempPeriodUnit.Location = New Point(lblTempPeriod.Location.X + lblTempPeriod.Width + leftOffset, 250)

                ' The buttons move up to y = 320 because the four hidden rows free the space they
                ' use in the tall layout.
                btnNumericStart.Location = New Point(332, 320)
                btnNumericStop.Location = New Point(475, 320)

                lblAirTempLabel.Visible = False
                lblAirTemp.Visible = False
                lblAirTempUnit.Visible = False
                lblRHLabel.Visible = False
                lblRH.Visible = False
                lblRHUnit.Visible = False

                lblFanSpeedLabel.Visible = False
                lblFanSpeed.Visible = False
                lblFanSpeedUnit.Visible = False
                lblFanStatusLabel.Visible = False
                lblFanStatus.Visible = False

            End If

            btnNumericStop.Enabled = False

            ' Label Text properties are passed ByRef, so Visual Basic writes the returned strings
            ' back into both labels after the call. On failure they are written back empty, and
            ' the Boolean result is not checked, so the panel is still shown.
            GetUnitLabels(lblPressureUnit.Text, lblSensorTempUnit.Text)

            pnlNumeric.Visible = True

        Catch ex
            MsgBox("SetUpNumericTab(): " & ex.Message)
            clsGlobal.AppendToErrorLog("SetUpNumericTab(): " & ex.Message)
        End Try

    End Sub

    '******************************************************************************************************
    ' Purpose:                  This function performs initialization and UI setup for the application.
    ' Inputs:                   None.
    ' Outputs:                  None.
    ' Dependencies:             None.
    ' Restrictions/Limitations: This function should be called after the connection to the device has been
    '                               established.
    ' Revision history:         None.
    '******************************************************************************************************
    ''' <summary>
    ''' Initializes the UI -- namely sets the values of labels to values that are held in the device object.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeUI()

        ' Shows the status strip and fills it from values already held in the device object; only
        ' the status message touches other code.
        ConfigTabUIBusy()

        StatusStrip1.Visible = True

        UpdateStatusMessageNoError("Reading parameter data from device...")

        'Get the device info
        ssModel.Text = device.ModelNumber.Trim
        ssSerialNumber.Text = device.SerialNumber
        ssID.Text = device.DeviceID
        ' The port number is shown with a "COM" prefix, for example port 3 shows as "COM3".
        ssPort.Text = "COM" & device.COMPort.ToString
        ssBaud.Text = device.BaudRate.ToString

    End Sub

#End Region 'Tab API(s)

End Class
