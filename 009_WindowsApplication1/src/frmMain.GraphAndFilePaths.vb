' Runs the live graphing loop for the device and also handles file-path persistence,
' parameter-tree refresh and plot export. UpdateGraph first gathers parsing setup values from the
' command-value table and the device. It then chooses the Y label and output format from the
' measurement type and sets the serial measurement timeout from PI, TI and the baud rate. After
' that it loops, taking measurements, plotting and optionally logging them until graphicAbort is
' set. Static start times inside UpdateGraph persist between calls, so Resume keeps the timeline
' that the last cleared start began.
Imports System
Imports System.Runtime
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.IO.Ports
Imports System.Security.Permissions
Imports System.Runtime.CompilerServices

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' With clearGraph True the plot and both time origins are reset; with False (Resume) the
    ''' existing points and the static start times are kept, so elapsed time continues from the
    ''' earlier run. Every early exit calls GraphicTabUIIdle to undo GraphicTabUIBusy.
    ''' </summary>
    Private Sub UpdateGraph(ByVal clearGraph As Boolean)
        Dim temp, value As String
        Dim elapsedString As String
        Dim end_time As TimeSpan
        Dim seconds_since_start, xAxisDivisor As Double
        Dim outputFormat As String
        Dim pi, ti, totalTime As Integer
        Dim parse As ParseData
        Dim start_seconds As Double
        Dim dataValue As Double

        ' Static, so these survive between calls on the same form; start_nanoseconds holds
        ' DateTime ticks (100-nanosecond units) and drives the plot's X value, while start_date
        ' drives the logged elapsed-time text.
        Static start_nanoseconds As Long
        Static start_date As DateTime
        Dim ch As String = ""

        value = ""
        temp = ""
        outputFormat = ""
        ' Starting at -1 means the first elapsed-time point, which is never negative, always
        ' passes the strictly-increasing check further down.
        start_seconds = -1

        Try
            GraphicTabUIBusy()

            plot.ClearLegends()
            plot.PlotTitle = "S/N: " & device.SerialNumber

            plot.YTracking = True
            plot.XTracking = True

            ' The size is assigned only when it differs, so an existing buffer already at
            ' 1,000,000 is left alone.
            If (plot.RingBufferSize <> 1000000) Then
                plot.RingBufferSize = 1000000
            End If

            ' Cleared before the loop because the loop is a Do...Loop While: a leftover True would
            ' still allow exactly one measurement before stopping.
            graphicAbort = False


            UpdateStatusMessageNoError("Gathering setup information...")

            ' These four values are read from the locally cached table, not from the device, and
            ' are stored in parse for ParseMeasurementValue to use on each raw reading.
            db.OpenCommandValueTable(databaseFilename)
            db.QueryCommandValueTable("SU", value, temp, False)
            parse.SU = value
            db.QueryCommandValueTable("UN", value, temp, False)
            parse.UN = value
            db.QueryCommandValueTable("US", value, temp, False)
            parse.US = value
            db.QueryCommandValueTable("ZI", value, temp, False)
            parse.ZI = value
            db.CloseCommandValueTable()

            ' The TP/TS/CO/GE blocks share one pattern: support is checked against IQ data or the
            ' database depending on the device, and a supported value is read live. Any serial
            ' failure other than "Serial timeout" aborts graphing. A timeout is tolerated and the
            ' returned value is kept. Unsupported TP defaults to "1" while the others default to
            ' "".
            If device.IQSupported Then
                If iq.CommandSupported("TP") Then
                    parse.TP = comPort.GetParameter("TP")

                    If comPort.Success = False And (comPort.SerialErrorMessage = "Serial timeout") = False Then
                        MsgBox("UpdateGraph():  Serial error while getting TP value: " & comPort.SerialErrorMessage)
                        clsGlobal.AppendToErrorLog("UpdateGraph():  Serial error while getting TP value: " & comPort.SerialErrorMessage)
                        GraphicTabUIIdle()
                        Exit Sub
                    End If
                Else
                    parse.TP = "1"
                End If
            Else
                If db.CommandSupported("TP") Then
                    parse.TP = comPort.GetParameter("TP")

                    If comPort.Success = False And (comPort.SerialErrorMessage = "Serial timeout") = False Then
                        MsgBox("UpdateGraph():  Serial error while getting TP value: " & comPort.SerialErrorMessage)
                        clsGlobal.AppendToErrorLog("UpdateGraph():  Serial error while getting TP value: " & comPort.SerialErrorMessage)
                        GraphicTabUIIdle()
                        Exit Sub
                    End If
                Else
                    parse.TP = "1"
                End If
            End If

            ' Same pattern as TP, with an empty string when TS is unsupported.
            If device.IQSupported Then
                If iq.CommandSupported("TS") Then
                    parse.TS = comPort.GetParameter("TS")

                    If comPort.Success = False And (comPort.SerialErrorMessage = "Serial timeout") = False Then
                        MsgBox("UpdateGraph():  Serial error while getting TS value: " & comPort.SerialErrorMessage)
                        clsGlobal.AppendToErrorLog("UpdateGraph():  Serial error while getting TS value: " & comPort.SerialErrorMessage)
                        GraphicTabUIIdle()
                        Exit Sub
                    End If
                Else
                    parse.TS = ""
                End If
            Else
                If db.CommandSupported("TS") Then
                    parse.TS = comPort.GetParameter("TS")

                    If comPort.Success = False And (comPort.SerialErrorMessage = "Serial timeout") = False Then
                        MsgBox("UpdateGraph():  Serial error while getting TS value: " & comPort.SerialErrorMessage)
                        clsGlobal.AppendToErrorLog("UpdateGraph():  Serial error while getting TS value: " & comPort.SerialErrorMessage)
                        GraphicTabUIIdle()
                        Exit Sub
                    End If
                Else
                    parse.TS = ""
                End If
            End If

            ' Same pattern for CO; unsupported leaves it empty.
            If device.IQSupported Then
                If iq.CommandSupported("CO") Then
                    parse.CO = comPort.GetParameter("CO")

                    If comPort.Success = False And (comPort.SerialErrorMessage = "Serial timeout") = False Then
                        MsgBox("UpdateGraph():  Serial error while getting CO value: " & comPort.SerialErrorMessage)
                        clsGlobal.AppendToErrorLog("UpdateGraph():  Serial error while getting CO value: " & comPort.SerialErrorMessage)
                        GraphicTabUIIdle()
                        Exit Sub
                    End If
                Else
                    parse.CO = ""
                End If
            Else
                If db.CommandSupported("CO") Then
                    parse.CO = comPort.GetParameter("CO")

                    If comPort.Success = False And (comPort.SerialErrorMessage = "Serial timeout") = False Then
                        MsgBox("UpdateGraph():  Serial error while getting CO value: " & comPort.SerialErrorMessage)
                        clsGlobal.AppendToErrorLog("UpdateGraph():  Serial error while getting CO value: " & comPort.SerialErrorMessage)
                        GraphicTabUIIdle()
                        Exit Sub
                    End If
                Else
                    parse.CO = ""
                End If
            End If

            ' Same pattern for GE; unsupported leaves it empty.
            If device.IQSupported Then
                If iq.CommandSupported("GE") Then
                    parse.GE = comPort.GetParameter("GE")

                    If comPort.Success = False And (comPort.SerialErrorMessage = "Serial timeout") = False Then
                        MsgBox("UpdateGraph():  Serial error while getting GE value: " & comPort.SerialErrorMessage)
                        clsGlobal.AppendToErrorLog("UpdateGraph():  Serial error while getting GE value: " & comPort.SerialErrorMessage)
                        GraphicTabUIIdle()
                        Exit Sub
                    End If
                Else
                    parse.GE = ""
                End If
            Else
                If db.CommandSupported("GE") Then
                    parse.GE = comPort.GetParameter("GE")

                    If comPort.Success = False And (comPort.SerialErrorMessage = "Serial timeout") = False Then
                        MsgBox("UpdateGraph():  Serial error while getting GE value: " & comPort.SerialErrorMessage)
                        clsGlobal.AppendToErrorLog("UpdateGraph():  Serial error while getting GE value: " & comPort.SerialErrorMessage)
                        GraphicTabUIIdle()
                        Exit Sub
                    End If
                Else
                    parse.GE = ""
                End If
            End If

            ' The measurement-type index picks the Y label and the output format later passed to
            ' comPort.MeasurementType; an index outside 0–5 leaves outputFormat as "" and the
            ' label unchanged.
            Select Case cboMeasurementType.SelectedIndex

                Case 0  'Pressure
                    ' These lookups use the form's own QueryCommandValueTable, whose False result
                    ' ends graphing, unlike the db calls above, which ignore failure.
                    If Not QueryCommandValueTable("UN", ch, "", False) Then
                        GraphicTabUIIdle()
                        Exit Sub
                    End If

                    ' "0" takes the unit text from UM, "1" chooses the psi variant from PO, and
                    ' any other code leaves the previous Y label in place.
                    Select Case ch

                        Case "0"
                            If Not QueryCommandValueTable("UM", value, "", False) Then
                                GraphicTabUIIdle()
                                Exit Sub
                            End If

                            plot.YLabel = "Pressure (" & value & ")"

                        Case "1"
                            If Not QueryCommandValueTable("PO", value, "", False) Then
                                GraphicTabUIIdle()
                                Exit Sub
                            End If

                            Select Case value

                                Case "0"
                                    plot.YLabel = "Pressure (psia)"

                                Case "1"
                                    plot.YLabel = "Pressure (psig)"

                                Case "2"
                                    plot.YLabel = "Pressure (psid)"

                            End Select

                        Case "2"
                            plot.YLabel = "Pressure (hPa)"

                        Case "3"
                            plot.YLabel = "Pressure (bar)"

                        Case "4"
                            plot.YLabel = "Pressure (kPa)"

                        Case "5"
                            plot.YLabel = "Pressure (MPa)"

                        Case "6"
                            plot.YLabel = "Pressure (inHg)"

                        Case "7"
                            plot.YLabel = "Pressure (mmHg)"

                        Case "8"
                            plot.YLabel = "Pressure (mH2O)"

                    End Select

                    outputFormat = "P3"

                Case 1  'Temperature

                    If Not QueryCommandValueTable("TU", value, "", False) Then
                        GraphicTabUIIdle()
                        Exit Sub
                    End If

                    Select Case value

                        Case "0"
                            plot.YLabel = "Sensor temperature (°C)"

                        Case "1"
                            plot.YLabel = "Sensor temperature (°F)"

                    End Select

                    outputFormat = "Q3"

                Case 2  'Pressure period
                    plot.YLabel = "Pressure period (microseconds)"
                    outputFormat = "P1"

                Case 3  'Temperature period
                    plot.YLabel = "Temperature period (microseconds)"
                    outputFormat = "Q1"

                Case 4  'Air temperature
                    plot.YLabel = "Air temperature (°C)"
                    outputFormat = "TT"

                Case 5  'Relative humidity
                    plot.YLabel = "Relative humidity (%)"
                    outputFormat = "RH"

            End Select

            ' xAxisDivisor turns seconds into the chosen unit, e.g. with minutes selected and
            ' SECONDS_PER_MINUTE at 60, a reading 90 seconds in is plotted at 1.5.
            Select Case frmGraphicOptions.XAxisUnit

                Case 0
                    xAxisDivisor = 1
                    plot.XLabel = "Elapsed time (seconds)"

                Case 1
                    xAxisDivisor = SECONDS_PER_MINUTE
                    plot.XLabel = "Elapsed time (minutes)"

                Case 2
                    xAxisDivisor = SECONDS_PER_HOUR
                    plot.XLabel = "Elapsed time (hours)"

                Case 3
                    xAxisDivisor = SECONDS_PER_DAY
                    plot.XLabel = "Elapsed time (days)"

            End Select

            ' Time-of-day mode plots with AddDataPointDateTime, so the elapsed-time label is
            ' blanked.
            If frmGraphicOptions.XAxisType = 1 Then
                plot.XLabel = ""
            End If

            ' CType throws on a non-integer value, which lands in the outer Catch rather than in
            ' the Else branch.
            If QueryCommandValueTable("PI", value, "", False) Then
                pi = CType(value, Integer)
            Else
                GraphicTabUIIdle()
                Exit Sub
            End If

            If QueryCommandValueTable("TI", value, "", False) Then
                ti = CType(value, Integer)
            Else
                GraphicTabUIIdle()
                Exit Sub
            End If

            ' Time in milliseconds to send 50 ten-bit characters: at 9600 baud, 1/9600*10*1000*50
            ' ≈ 52.08, stored as the Integer 52.
            totalTime = (1 / device.BaudRate * 10 * 1000 * 50)
            ' Scales the per-message time by PI+TI with 20% margin, e.g. PI=10, TI=10 at 9600 baud
            ' gives 20*52*1.2 = 1248.
            comPort.MeasurementTimeoutMs = (pi + ti) * totalTime * 1.2
            comPort.MeasurementType = outputFormat

            ' Both origins are reset together so plot X and logged elapsed time start from the
            ' same moment.
            If clearGraph Then
                plot.ClearPlot()
                start_date = Now
                start_nanoseconds = DateTime.Now.Ticks
            End If

            Do

                ' Only the plot's time origin restarts here; start_date is untouched, so logged
                ' elapsed times keep counting from the original start.
                If clearButtonClicked Then
                    plot.ClearPlot()
                    clearButtonClicked = False
                    start_nanoseconds = DateTime.Now.Ticks
                End If

                ' TakeMeasurement blocks up to MeasurementTimeoutMs, which also paces the loop.
                temp = comPort.TakeMeasurement()

                If comPort.Success = True Then

                    value = ParseMeasurementValue(temp, parse)

                    ' Ticks are 100 ns, so dividing by 10,000,000 gives seconds, e.g. 150,000,000
                    ' ticks is 15 s, then scaled by xAxisDivisor.
                    seconds_since_start = ((DateTime.Now.Ticks - start_nanoseconds) / 10000000) / xAxisDivisor

                    ' A non-numeric parse result is not plotted but still appears in the status
                    ' message below.
                    If IsNumeric(value) Then

                        dataValue = CType(value, Double)

                        If frmGraphicOptions.XAxisType = 0 Then  'Elapsed time

                            ' Points are added only when X strictly increases, dropping equal or
                            ' backward timestamps; start_seconds is updated either way so the next
                            ' comparison uses the latest time.
                            If seconds_since_start > start_seconds Then
                                plot.AddDataPointElapsedTime(seconds_since_start, dataValue)
                            End If

                            start_seconds = seconds_since_start

                        ElseIf frmGraphicOptions.XAxisType = 1 Then  'Time of day
                            plot.AddDataPointDateTime(dataValue)

                        End If
                    End If

                    If chkGraphicLogData.Checked Then

                        ' The hour field uses the whole elapsed hours, so a log that runs 25 hours
                        ' writes "25" for the hour field.
                        end_time = Now.Subtract(start_date)

                        ' "0#" pads to two digits and "00#" to three, e.g. 1 h 2 min 3.045 s
                        ' becomes "01:02:03.045".
                        elapsedString = CLng(Math.Floor(end_time.TotalHours)).ToString("0#") & ":" & end_time.Minutes.ToString("0#") _
                            & ":" & end_time.Seconds.ToString("0#") & "." & end_time.Milliseconds.ToString("00#")

                        ' Needs lsw open for writing whenever the log checkbox is checked; each
                        ' line is "elapsed,value".
                        lsw.WriteLine(elapsedString & "," & dataValue.ToString())

                    End If


                    'Update status message indicating data logging status

                    If chkGraphicLogData.Checked Then
                        UpdateStatusMessageNoError("Value: " & value & "     Data logging: Enabled")
                    Else
                        UpdateStatusMessageNoError("Value: " & value & "     Data logging: Disabled")
                    End If

                Else
                    ' A failed measurement is only logged; the loop keeps going, so a lost
                    ' connection adds one log entry per attempt until graphing is aborted.
                    AppendToErrorLog("btnGraphicStart_Click() - " & comPort.SerialErrorMessage)
                End If

            Loop While Not graphicAbort

            GraphicTabUIIdle()

        Catch ex As Exception
            ' Any exception ends the loop, reports and logs the message, and restores the idle UI.
            MsgBox("btnGraphicStart_Click(): " & ex.Message, , "Error")
            AppendToErrorLog("btnGraphicStart_Click(): " & ex.Message)
            GraphicTabUIIdle()
            Exit Try
        End Try
    End Sub

    ''' <summary>
    ''' Resumes without clearing, reusing the current plot and the static start times from the last
    ''' cleared start.
    ''' </summary>
    Private Sub btnGraphicResume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGraphicResume.Click
        UpdateGraph(False)
    End Sub

    ''' <summary>
    ''' Stores the three paths as VB program settings under the HKCU key named below;
    ''' GetFilePathsFromRegistry reads them back with the same application, section and key names.
    ''' </summary>
    Public Sub SaveFilePathsToRegistry()
        Dim regPerm As RegistryPermission

        Try
            ' Write and Create are given one at a time, as Mono refuses the two together in the constructor.
            regPerm = New RegistryPermission(RegistryPermissionAccess.Write, "HKEY_CURRENT_USER\Software\VB and VBA Program Settings")
            regPerm.AddPathList(RegistryPermissionAccess.Create, "HKEY_CURRENT_USER\Software\VB and VBA Program Settings")

            ' Any exception is shown and logged but not rethrown, so callers continue even if
            ' saving failed.
            SaveSetting("DQI3", "Settings", "SetupFilePath", setupFilePath)
            SaveSetting("DQI3", "Settings", "ConfigReportPath", configReportPath)
            SaveSetting("DQI3", "Settings", "IFReportPath", IFReportPath)

        Catch ex As Exception
            MsgBox("SaveFilePathsInRegistry(): " & ex.Message)
            AppendToErrorLog("SaveFilePathsInRegistry(): " & ex.Message)
        End Try

    End Sub

    '****************************************************************************************************

    Public Sub GetFilePathsFromRegistry()
        ' Loads the three paths saved by SaveFilePathsToRegistry; an exception is shown and
        ' logged, leaving any path not yet read at its prior value.
        Dim regPerm As RegistryPermission
        Try
            regPerm = New RegistryPermission(RegistryPermissionAccess.Read, "HKEY_CURRENT_USER\Software\VB and VBA Program Settings")

            ' Each path falls back to DQI_DATA_PATH when the key has no stored value.
            setupFilePath = GetSetting("DQI3", "Settings", "SetupFilePath", DQI_DATA_PATH)
            configReportPath = GetSetting("DQI3", "Settings", "ConfigReportPath", DQI_DATA_PATH)
            IFReportPath = GetSetting("DQI3", "Settings", "IFReportPath", DQI_DATA_PATH)

        Catch ex As Exception
            MsgBox("GetFilePathsFromRegistry(): " & ex.Message)
            AppendToErrorLog("GetFilePathsFromRegistry(): " & ex.Message)
        End Try

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click


    End Sub

    ''' <summary>
    ''' Rebuilds the command-value table from IQ data, the generic database entry, or the
    ''' device-type entry, then repopulates the tree and opens the editor on the first node. The
    ''' activity indicator and status message bracket the work.
    ''' </summary>
    Private Sub RefreshTreeList()

        'Update status message

        UpdateStatusMessageNoError("Reading parameter data from device...")

        'Show busy indicator in center of tree list

        ShowActivityIndicator(pbActivityIndicator, TreeList1, TreeList1.Width / 2, _
                              TreeList1.Height / 2)

        'Clear the tree list

        TreeList1.ClearNodes()

        'Refresh the command values table

        If device.IQSupported Then

            ' The port stays closed while IQ command values are updated and is reopened before the
            ' table is initialised from them.
            comPort.ClosePort()
            iq.UpdateIQCommandDataValues(True)
            comPort.OpenPort()
            InitializeCommandValuesTableByIQ()

        ElseIf genericDevice Then

            'Query command data from the generic device (if possible)

            If Not db.GetCommandDataFromDB("GENERIC", device.FirmwareVersion, databaseFilename, False) Then
                ' Missing command data for the device ends the whole application, not just the
                ' refresh.
                Application.Exit()
                Exit Sub
            End If

            InitializeCommandValuesTableByQuery()

        Else

            'Query command data from the specified device/firmware version combination

            Dim dv As String

            ' MET4 and MET4A share the "MET" database entry; other device types look themselves up
            ' by name.
            If device.DeviceType = "MET4" Or device.DeviceType = "MET4A" Then
                dv = "MET"
            Else
                dv = device.DeviceType
            End If

            If Not db.GetCommandDataFromDB(dv, device.FirmwareVersion, databaseFilename, False) Then
                Application.Exit()
                Exit Sub
            End If

            InitializeCommandValuesTableByQuery()

        End If

        'Repopulate the tree list with the new data

        PopulateTreeList()

        'Set the focus to the tree list

        TreeList1.FocusedNode = TreeList1.Nodes.FirstNode
        ' Column index 3 is the fourth column, where the editor opens on the focused first node.
        TreeList1.FocusedColumn = TreeList1.Columns(3)
        TreeList1.ShowEditor()

        'Clear the status message

        UpdateStatusMessageNoError("")

        'Hide busy indicator

        HideActivityIndicator(pbActivityIndicator)

    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ' Writes the snapshot, data and properties of Plot1 to fixed names in the application
        ' path, overwriting earlier files of the same names.
        Plot1.SnapShot.Save(AppPath() & "Test.png", Imaging.ImageFormat.Png)
        Plot1.SaveDataToFile(AppPath() & "Test.dat")
        Plot1.SavePropertiesToFile(AppPath() & "Test.cfg")
    End Sub

End Class
