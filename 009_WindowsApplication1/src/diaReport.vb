' Builds a configuration report for the selected device and shows it in rtbReport, keeping a
' second, paginated copy in a hidden RichTextBoxEx for printing. The form's Load handler fills the
' display copy, and btnPrintReport_Click fills the print copy through the parallel "RTBex"
' methods. Both copies are built the same way: open the command value table, append a header, then
' a fixed list of calibration coefficients, then the other parameters in the selected device's
' first command group, then close the table. Each row is fetched with QueryCommandValueTable and
' laid out in fixed Courier New columns. Printing steps through the hidden box with FormatRange,
' carrying a character offset from page to page.
Imports System.Drawing.Printing
Public Class diaReport

    ''' <summary>
    ''' Shared singletons: the device database, the currently selected device and the IQ metadata,
    ''' read by every report-building method below.
    ''' </summary>
    Private db As DeviceDatabase = DeviceDatabase.Instance
    Private device As SelectedDevice = SelectedDevice.Instance
    Private iq As IQMetadataDatabase = IQMetadataDatabase.Instance

    ''' <summary>
    ''' Filled by diaReport_Load; only element 0 is used, as the filter deciding which database
    ''' commands appear in the parameter section.
    ''' </summary>
    Private cmdGroups As DeviceDatabase.DQCommandGroup()

    ''' <summary>
    ''' Hidden print copy of the report, built separately from rtbReport because it carries
    ''' page-break padding and "--- Page N ---" labels that the on-screen copy does not.
    ''' </summary>
    Private myRichTextBoxEx As RichTextBoxEx
    ''' <summary>
    ''' Print cursor: the character index where the next printed page starts, reset by
    ''' printDoc_BeginPrint and advanced by printDoc_PrintPage.
    ''' </summary>
    Private m_nFirstCharOnPage As Integer

    Private date_info As System.Globalization.DateTimeFormatInfo = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat

    ''' <summary>
    ''' Captured once when the form is created, so the screen header, the saved file and every
    ''' printed page all show the same date and time, however long the form stays open.
    ''' </summary>
    Private currentTime As String = FormatDateTime(Now, DateFormat.LongTime)
    Private currentDate As String = FormatDateTime(Now, DateFormat.ShortDate)
    Private databaseFilename As String


    ''' <summary>
    ''' The culture lines change the whole thread, so they stay in force after this form closes. VB
    ''' runs field initializers before this body, so currentTime and currentDate were already
    ''' formatted under the previous culture.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US")

        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Once closed the instance is disposed, so a caller has to create a new diaReport for each
    ''' showing.
    ''' </summary>
    Private Sub diaReport_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()

    End Sub


    ''' <summary>
    ''' Order matters here: cmdGroups must be filled before RTBAppendCommands reads cmdGroups(0),
    ''' and the command value table must be open while the Append methods query it.
    ''' </summary>
    Private Sub diaReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        rtbReport.Clear()
        myRichTextBoxEx = New RichTextBoxEx
        myRichTextBoxEx.Visible = False
        rtbReport.TabStop = False

        'Get the path of the database file.
        databaseFilename = clsGlobal.GetDatabaseFilename()

        'Get the command list for the selected device.
        Dim group As String

        ' IQ devices take their command groups from the IQ metadata; a failure is reported and
        ' logged, and loading carries on.
        If device.IQSupported Then
            If iq.GetIQCommandGroups(False, cmdGroups) = False Then
                MsgBox("diaReport_Load(): Cannot get IQ command groups")
                clsGlobal.AppendToErrorLog("diaReport_Load(): Cannot get IQ command groups")
            End If
        Else
            ' MET4 and MET4A share the "MET" command group; any other device type is looked up
            ' under its own type name.
            If (device.DeviceType = "MET4" Or device.DeviceType = "MET4A") Then
                group = "MET"
            Else
                group = device.DeviceType
            End If

            ' When the device-specific lookup fails, the "GENERIC" group is tried; if that also
            ' fails the whole application exits.
            If db.GetCommandGroups(group, device.FirmwareVersion, databaseFilename, True, cmdGroups) = False Then
                If db.GetCommandGroups("GENERIC", device.FirmwareVersion, databaseFilename, False, cmdGroups) = False Then
                    Application.Exit()
                End If
            End If
        End If

        'Get the coefficient and value data from the value table.
        If db.OpenCommandValueTable(databaseFilename) = True Then
            ' Header, coefficients, then parameters: each call appends at the end of rtbReport, so
            ' this order is the order on screen.
            rtbReport.Clear()
            RTBAppendReportHeader()
            RTBAppendCoefficients()
            RTBAppendCommands()
        Else
            MsgBox("diaReport_Load(): Cannot open command value table: " + databaseFilename)
            clsGlobal.AppendToErrorLog("diaReport_Load(): Cannot open command value table: " + databaseFilename)
        End If


        ' Called whether or not the open above succeeded.
        db.CloseCommandValueTable()

        rtbReport.TabStop = False
        ' Appending leaves the caret at the end of the text, so it is moved back to the start to
        ' show the top of the report.
        rtbReport.SelectionStart = 0
        rtbReport.ScrollToCaret()

        'Center the form.
        CenterToScreen()

    End Sub


    ''' <summary>
    ''' Selecting an empty range at the very end makes the font and alignment set next apply only to
    ''' the text appended after it, leaving earlier formatting untouched. An error is shown and
    ''' logged rather than thrown, so the caller keeps appending.
    ''' </summary>
    Private Sub RTBAppendText(ByVal text As String, ByVal font As String, ByVal fontSize As Integer, ByVal style As FontStyle, ByVal alignment As HorizontalAlignment)
        Try
            With rtbReport
                .Select(.TextLength, 0)
                .SelectionFont = New Font(font, fontSize, style)
                .SelectionAlignment = alignment
                .AppendText(text)
            End With
        Catch ex As Exception
            MsgBox("RTBAppendText(): " + ex.Message)
            clsGlobal.AppendToErrorLog("RTBAppendText(): " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same as RTBAppendText but writes to the hidden print copy.
    ''' </summary>
    Private Sub RTBexAppendText(ByVal text As String, ByVal font As String, ByVal fontSize As Integer, ByVal style As FontStyle, ByVal alignment As HorizontalAlignment)
        Try
            With myRichTextBoxEx
                .Select(.TextLength, 0)
                .SelectionFont = New Font(font, fontSize, style)
                .SelectionAlignment = alignment
                .AppendText(text)
            End With
        Catch ex As Exception
            MsgBox("RTBexAppendText(): " + ex.Message)
            clsGlobal.AppendToErrorLog("RTBexAppendText(): " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one report row: the command name, its stored value and its description. The font and
    ''' fontSize arguments are not used; rows are always 10 pt Courier New, and only style and
    ''' alignment are passed through.
    ''' </summary>
    Private Sub RTBAppendCommandRecord(ByVal command As String, ByVal font As String, ByVal fontSize As Integer, ByVal style As FontStyle, ByVal alignment As HorizontalAlignment)
        Dim index As Integer = 0
        Dim value As String = ""
        Dim description As String = ""
        Dim text As String

        Try
            db.QueryCommandValueTable(command, value, description, False)
            ' Trailing blanks are dropped before measuring, so padding stored with the value does
            ' not force a wrapped row.
            value = value.TrimEnd

            ' Values longer than 20 characters are cut into 20-character chunks. For a
            ' 45-character value, index 0 gives the first row with the name and description, index
            ' 20 gives a continuation row of 20 characters, index 40 gives one of 5 characters,
            ' and at index 60 the loop stops, for three rows in all.
            If value.Length > 20 Then
                Do
                    If value.Substring(index).Length >= 20 Then
                        text = value.Substring(index, 20)
                    Else
                        text = value.Substring(index)
                    End If

                    If (index = 0) Then
                        ' The name starts at column 2 and is padded to 4 characters, so the value
                        ' starts at column 6. The value is padded to 22 characters, so the
                        ' description starts at column 28. A name over 4 characters makes Space
                        ' receive a negative count, which throws and lands in the Catch below.
                        RTBAppendText(Space(2) + command + Space(4 - (command.Length)) + text + Space(22 - (text.Length)) + description + vbCrLf, "Courier New", 10, style, alignment)
                    Else
                        ' Six spaces put continuation chunks directly under the value column of
                        ' the first row.
                        RTBAppendText(Space(6) + text + vbCrLf, "Courier New", 10, style, alignment)
                    End If
                    index += 20

                Loop While index <= value.Length
            Else
                ' Short values use the same column layout as the first wrapped row. A value of
                ' exactly 20 characters still fits here, because only lengths over 20 take the
                ' wrapping branch.
                RTBAppendText(Space(2) + command + Space(4 - (command.Length)) + value + Space(22 - (value.Length)) + description + vbCrLf, "Courier New", 10, style, alignment)
            End If

        Catch ex As Exception
            MsgBox("RTBAppendCommandRecord(): " + ex.Message)
            clsGlobal.AppendToErrorLog("RTBAppendCommandRecord(): " + ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Same layout as RTBAppendCommandRecord, written to the print copy, and also reports through
    ''' linesPrinted how many rows it added, which RTBexAppendCommands uses for pagination.
    ''' </summary>
    Private Sub RTBexAppendCommandRecord(ByVal command As String, ByVal font As String, ByVal fontSize As Integer, ByVal style As FontStyle, ByVal alignment As HorizontalAlignment, ByRef linesPrinted As Integer)
        Dim index As Integer = 0
        Dim value As String = ""
        Dim description As String = ""
        Dim text As String

        Try
            db.QueryCommandValueTable(command, value, description, False)
            value = value.TrimEnd

            If value.Length > 20 Then
                ' Reset before counting, because the caller passes the same variable on every
                ' call.
                linesPrinted = 0

                Do
                    If value.Substring(index).Length >= 20 Then
                        text = value.Substring(index, 20)
                    Else
                        text = value.Substring(index)
                    End If

                    If (index = 0) Then
                        RTBexAppendText(Space(2) + command + Space(4 - (command.Length)) + text + Space(22 - (text.Length)) + description + vbCrLf, "Courier New", 10, style, alignment)
                    Else
                        RTBexAppendText(Space(6) + text + vbCrLf, "Courier New", 10, style, alignment)
                    End If

                    linesPrinted += 1
                    index += 20
                Loop While index <= value.Length
            Else
                RTBexAppendText(Space(2) + command + Space(4 - (command.Length)) + value + Space(22 - (value.Length)) + description + vbCrLf, "Courier New", 10, style, alignment)
                linesPrinted = 1
            End If

        Catch ex As Exception
            MsgBox("RTBexAppendCommandRecord(): " + ex.Message)
            clsGlobal.AppendToErrorLog("RTBexAppendCommandRecord(): " + ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The leading blank lines and the centered bold title appear only on the screen copy. The
    ''' printed header starts straight at the title.
    ''' </summary>
    Private Sub RTBAppendReportHeader()
        Try
            rtbReport.AppendText(vbCrLf + vbCrLf)
            RTBAppendText("PRINOZO CONFIGURATION REPORT", "Lucinda Console", 16, FontStyle.Bold, HorizontalAlignment.Center)
            rtbReport.AppendText(vbCrLf + vbCrLf)
            ' The padding makes the "Date:" and "Time:" labels start at column 52 whatever the
            ' model and serial lengths: 2 + 7 + 43 = 52 and 2 + 15 + 35 = 52. For a 10-character
            ' model, Space(33) is inserted.
            RTBAppendText(Space(2) + "Model: " + device.ModelNumber + Space(43 - device.ModelNumber.Length) + "Date: " + currentDate + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendText(Space(2) + "Serial Number: " + device.SerialNumber + Space(35 - device.SerialNumber.Length) + "Time: " + currentTime + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            ' The Device ID line uses a fixed 37-space gap, so its right-hand label moves with the
            ' ID's length.
            RTBAppendText(Space(2) + "Device ID: " + device.DeviceID + Space(37) + "DQI 3 Version: " + Application.ProductVersion + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendText(Space(2) + "Baud Rate: " + CStr(device.BaudRate) + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
        Catch ex As Exception
            MsgBox("RTBAppendReportHeader(): " + ex.Message)
            clsGlobal.AppendToErrorLog("RTBAppendReportHeader(): " + ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Print-copy header, appended again by RTBexAppendCommands at the top of each new page.
    ''' </summary>
    Private Sub RTBexAppendReportHeader()
        Try
            RTBexAppendText("PRINOZO CONFIGURATION REPORT", "Lucinda Console", 16, FontStyle.Bold, HorizontalAlignment.Center)
            myRichTextBoxEx.AppendText(vbCrLf + vbCrLf)
            RTBexAppendText(Space(2) + "Model: " + device.ModelNumber + Space(43 - device.ModelNumber.Length) + "Date: " + currentDate + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBexAppendText(Space(2) + "Serial Number: " + device.SerialNumber + Space(35 - device.SerialNumber.Length) + "Time: " + currentTime + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBexAppendText(Space(2) + "Device ID: " + device.DeviceID + Space(37) + "DQI 3 Version: " + Application.ProductVersion + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBexAppendText(Space(2) + "Baud Rate: " + CStr(device.BaudRate) + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
        Catch ex As Exception
            MsgBox("RTBexAppendReportHeader(): " + ex.Message)
            clsGlobal.AppendToErrorLog("RTBexAppendReportHeader(): " + ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Column headings for the parameter section. "Value" starts at column 10 and "Description" at
    ''' column 45, which is not the data columns used by the record rows.
    ''' </summary>
    Private Sub RTBAppendCommandsHeader()
        Dim dashes As String

        Try
            dashes = StrDup(80, "-")
            RTBAppendText(dashes + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendText("CONFIGURATION PARAMETERS" + vbCrLf, "Courier New", 10, FontStyle.Bold, HorizontalAlignment.Center)
            RTBAppendText(Space(1) + "Parm" + Space(5) + "Value" + Space(30) + "Description" + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendText(dashes + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
        Catch ex As Exception
            MsgBox("RTBAppendCommandsHeader(): " + ex.Message)
            clsGlobal.AppendToErrorLog("RTBAppendCommandsHeader(): " + ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' 78 dashes rather than the screen copy's 80, to fit the printed width.
    ''' </summary>
    Private Sub RTBexAppendCommandsHeader()
        Dim dashes As String

        Try
            dashes = StrDup(78, "-")
            RTBexAppendText(dashes + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBexAppendText("CONFIGURATION PARAMETERS" + vbCrLf, "Courier New", 10, FontStyle.Bold, HorizontalAlignment.Center)
            RTBexAppendText(Space(1) + "Parm" + Space(5) + "Value" + Space(30) + "Description" + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBexAppendText(dashes + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
        Catch ex As Exception
            MsgBox("RTBexAppendCommandsHeader(): " + ex.Message)
            clsGlobal.AppendToErrorLog("RTBexAppendCommandsHeader(): " + ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The coefficients are printed in this fixed order, separate from the database's command
    ''' order. RTBAppendCommands skips these same names so none appears twice. tmp, tmp1, index and
    ''' res are not read.
    ''' </summary>
    Private Sub RTBAppendCoefficients()
        Dim dashes As String
        Dim tmp As String = ""
        Dim tmp1 As Integer
        Dim index As String = ""
        Dim res As String = ""

        Try
            dashes = StrDup(80, "-")
            RTBAppendText(dashes + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendText("CALIBRATION COEFFICIENTS" + vbCrLf, "Courier New", 10, FontStyle.Bold, HorizontalAlignment.Center)
            RTBAppendText(Space(1) + "Coef" + Space(5) + "Value" + Space(30) + "Description" + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendText(dashes + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendCommandRecord("C1", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendCommandRecord("C2", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendCommandRecord("C3", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendCommandRecord("D1", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendCommandRecord("D2", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendCommandRecord("T1", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendCommandRecord("T2", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendCommandRecord("T3", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendCommandRecord("T4", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendCommandRecord("T5", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendCommandRecord("U0", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendCommandRecord("Y1", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendCommandRecord("Y2", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendCommandRecord("Y3", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)

            ' The S1, S2, Z1 and Z2 coefficients are listed only for MET4 and MET4A devices.
            If (device.DeviceType = "MET4") Or (device.DeviceType = "MET4A") Then
                RTBAppendCommandRecord("S1", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
                RTBAppendCommandRecord("S2", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
                RTBAppendCommandRecord("Z1", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
                RTBAppendCommandRecord("Z2", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            End If

            ' PA, PM and TC always close the coefficient block.
            RTBAppendCommandRecord("PA", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendCommandRecord("PM", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBAppendCommandRecord("TC", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
        Catch ex As Exception
            MsgBox("RTBAppendCoefficients(): " + ex.Message)
            clsGlobal.AppendToErrorLog("RTBAppendCoefficients(): " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Print-copy version of RTBAppendCoefficients. tmp1 only receives each row's line count, which
    ''' is not used here, so coefficient rows do not count toward the parameter pages' line limits.
    ''' </summary>
    Private Sub RTBexAppendCoefficients()
        Dim dashes As String
        Dim tmp As String = ""
        Dim tmp1 As Integer
        Dim index As String = ""
        Dim res As String = ""

        Try
            dashes = StrDup(78, "-")
            RTBexAppendText(dashes + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBexAppendText("CALIBRATION COEFFICIENTS" + vbCrLf, "Courier New", 10, FontStyle.Bold, HorizontalAlignment.Center)
            RTBexAppendText(Space(1) + "Coef" + Space(5) + "Value" + Space(30) + "Description" + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBexAppendText(dashes + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
            RTBexAppendCommandRecord("C1", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
            RTBexAppendCommandRecord("C2", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
            RTBexAppendCommandRecord("C3", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
            RTBexAppendCommandRecord("D1", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
            RTBexAppendCommandRecord("D2", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
            RTBexAppendCommandRecord("T1", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
            RTBexAppendCommandRecord("T2", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
            RTBexAppendCommandRecord("T3", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
            RTBexAppendCommandRecord("T4", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
            RTBexAppendCommandRecord("T5", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
            RTBexAppendCommandRecord("U0", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
            RTBexAppendCommandRecord("Y1", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
            RTBexAppendCommandRecord("Y2", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
            RTBexAppendCommandRecord("Y3", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)

            If (device.DeviceType = "MET4") Or (device.DeviceType = "MET4A") Then
                RTBexAppendCommandRecord("S1", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
                RTBexAppendCommandRecord("S2", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
                RTBexAppendCommandRecord("Z1", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
                RTBexAppendCommandRecord("Z2", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
            End If

            RTBexAppendCommandRecord("PA", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
            RTBexAppendCommandRecord("PM", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
            RTBexAppendCommandRecord("TC", "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, tmp1)
        Catch ex As Exception
            MsgBox("RTBexAppendCoefficients(): " + ex.Message)
            clsGlobal.AppendToErrorLog("RTBexAppendCoefficients(): " + ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Walks every command in database order and lists those in cmdGroups(0) that are not
    ''' coefficients or otherwise excluded. The count and the command names come from the IQ
    ''' metadata or from the device database, depending on IQSupported.
    ''' </summary>
    Private Sub RTBAppendCommands()
        Dim numCommands As Integer
        Dim command As String = ""
        Dim dbIndex As Integer

        Dim tmp As String = ""
        Dim tmp1 As Integer
        Dim index As Integer = 0
        Dim temp As String


        Try
            RTBAppendCommandsHeader()

            'Get a count of all the commands.
            If device.IQSupported Then
                numCommands = iq.IQCommandCount()
            Else
                numCommands = db.Database.CommandCount
            End If

            'Get the commands from the command table.
            For dbIndex = 0 To (numCommands - 1)
                If device.IQSupported Then
                    command = iq.Database.Commands(dbIndex).CommandName.ToUpper
                Else
                    command = db.Database.Commands(dbIndex).CommandName.ToUpper
                End If

                ' Names are upper-cased before the lookup, so the group's command list is checked
                ' against upper-case names.
                If cmdGroups(0).Commands.Contains(command) Then

                    Select Case command
                        Case "BR1", "BR2", "BR3", "BR4" 'These aren't configuration parameters.
                        Case "C1", "C2", "C3", "D1", "D2"   'These are coefficients and shouldn't be printed in this section.
                        Case "T1", "T2", "T3", "T4", "T5"   'These are coefficients and shouldn't be printed in this section.
                        Case "U0", "Y1", "Y2", "Y3" 'These are coefficients and shouldn't be printed in this section.
                        Case "S1", "S2", "Z1", "Z2"
                        Case "PA", "PM", "TC"
                        ' TS matches a case so it prints nothing; assigning temp has no effect on
                        ' the report.
                        Case "TS" 'TS is temperature source and redundant to TC
                            temp = command
                        ' Anything not excluded above becomes a parameter row.
                        Case Else
                            RTBAppendCommandRecord(command, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left)
                    End Select
                End If
            Next
        Catch ex As Exception
            MsgBox("RTBAppendCommands(): " + ex.Message)
            clsGlobal.AppendToErrorLog("RTBAppendCommands(): " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Print version of RTBAppendCommands that also paginates by counting rows in totalCount and
    ''' inserting page labels and repeated headers once a page's line budget is used up.
    ''' </summary>
    Private Sub RTBexAppendCommands()
        Dim numCommands As Integer
        Dim command As String = ""
        Dim dbIndex As Integer

        Dim printedLines As Integer
        Dim totalCount As Integer = 0
        Dim pageCount As Integer = 1
        Dim tmp As String = ""
        Dim tmp1 As Integer
        Dim index As Integer = 0
        Dim temp As String
        Dim linesPerPage As Integer
        Dim linesPerBlankPage As Integer


        Try

            ' The first page also holds the header and coefficient block, so it gets a smaller
            ' budget: 22 rows for MET4 and MET4A, which list four extra coefficients, and 26 for
            ' others.
            If (device.DeviceType = "MET4") Or (device.DeviceType = "MET4A") Then linesPerPage = 22 Else linesPerPage = 26  '22 if MTU6A
            ' Budget for every later page, which holds only the repeated headers before the
            ' parameter rows.
            linesPerBlankPage = 49   'Change this number if different report fonts are used.

            RTBexAppendCommandsHeader()

            'Get a count of all the commands.
            If device.IQSupported Then
                numCommands = iq.IQCommandCount()
            Else
                numCommands = db.Database.CommandCount
            End If

            'Get the commands from the command table.
            For dbIndex = 0 To (numCommands - 1)
                If device.IQSupported Then
                    command = iq.Database.Commands(dbIndex).CommandName.ToUpper
                Else
                    command = db.Database.Commands(dbIndex).CommandName.ToUpper
                End If

                If cmdGroups(0).Commands.Contains(command) Then

                    Select Case command
                        Case "BR1", "BR2", "BR3", "BR4" 'These aren't configuration parameters.
                        Case "C1", "C2", "C3", "D1", "D2"   'These are coefficients and shouldn't be printed in this section.
                        Case "T1", "T2", "T3", "T4", "T5"   'These are coefficients and shouldn't be printed in this section.
                        Case "U0", "Y1", "Y2", "Y3" 'These are coefficients and shouldn't be printed in this section.
                        Case "S1", "S2", "Z1", "Z2"
                        Case "PA", "PM", "TC"
                        Case Else
                            RTBexAppendCommandRecord(command, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Left, printedLines)
                            ' A wrapped value counts as several rows, so a three-row value moves
                            ' totalCount up by 3.
                            totalCount += printedLines

                            ' Chooses the budget for the page now being filled. For example, on
                            ' page 1 of a non-MET4 device, a break happens once totalCount reaches
                            ' 26. After that the limit is 49.
                            If pageCount = 1 Then
                                linesPerBlankPage = linesPerPage
                            Else
                                linesPerBlankPage = 49  'Change this number if different report fonts are used.
                            End If

                            'If we've printed the maximum number of lines (excluding headers and footers),
                            'then append 2 extra returns to force wrapping to the next page.  This is needed
                            'as the richtextbox is never filled with lines unless the entire report is printed.
                            If totalCount >= linesPerBlankPage Then
                                ' One blank line, a centered "--- Page N ---" label, then the
                                ' counters restart for the next page.
                                myRichTextBoxEx.AppendText(vbCrLf)
                                RTBexAppendText("--- Page " + pageCount.ToString + " ---" + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Center)
                                totalCount = 0
                                pageCount += 1
                                ' Each new page repeats the report header and column headings
                                ' before its next row.
                                RTBexAppendReportHeader()
                                RTBexAppendCommandsHeader()
                            End If

                            ' Compared with the device database's command count even when the loop
                            ' count came from the IQ metadata, and only checked when the last
                            ' command produced a row.
                            If dbIndex = db.Database.CommandCount - 1 Then

                                'If we're printing the last line of a page, then add blank lines into the 
                                'richtextbox and count them.
                                While totalCount < linesPerBlankPage

                                    ' Pads the last page with blank lines up to its budget, so the
                                    ' final page label lands at the bottom like the others. For
                                    ' example, with 49 allowed and 12 used, 37 blank lines are
                                    ' added.
                                    myRichTextBoxEx.AppendText(vbCrLf)
                                    totalCount += 1
                                End While

                                'Append the "Page X" text at the end of report.
                                myRichTextBoxEx.AppendText(vbCrLf)
                                RTBexAppendText("--- Page " + pageCount.ToString + " ---" + vbCrLf, "Courier New", 10, FontStyle.Regular, HorizontalAlignment.Center)
                            End If
                    End Select
                End If
            Next
        Catch ex As Exception
            MsgBox("RTBexAppendCommands(): " + ex.Message)
            clsGlobal.AppendToErrorLog("RTBexAppendCommands(): " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the on-screen copy, not the paginated print copy, as an RTF file named after the
    ''' device's serial number.
    ''' </summary>
    Private Sub btnSaveReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveReport.Click

        Try

            With SaveFileDialog1

                ' Refreshes clsGlobal.configReportPath from the registry first, so the dialog
                ' opens in the last folder used.
                frmMain.GetFilePathsFromRegistry()

                .InitialDirectory = clsGlobal.configReportPath
                .DefaultExt = ".rtf"
                .Filter = "Rich text file|*.rtf"
                .FileName = "DQI3 Configuration Report - SN " + device.SerialNumber + ".rtf"

                If .ShowDialog = DialogResult.OK Then
                    ' SaveFile with only a path writes rich text format.
                    rtbReport.SaveFile(.FileName)

                    'Save all the file paths back to the registry.
                    clsGlobal.configReportPath = IO.Path.GetDirectoryName(SaveFileDialog1.FileName)
                    ' The chosen folder becomes the new default and is written back to the
                    ' registry for next time.
                    frmMain.SaveFilePathsToRegistry()
                End If
            End With

        Catch ex As Exception
            MsgBox("btnSaveReport_Click(): " + ex.Message, , "Error")
            clsGlobal.AppendToErrorLog("btnSaveReport_Click(): " + ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Rebuilds the print copy from the database on each click, then prints it through
    ''' PrintDialog1. printTime and printDate are not used.
    ''' </summary>
    Private Sub btnPrintReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintReport.Click
        Dim printTime As String = FormatDateTime(Now, DateFormat.ShortTime)
        Dim printDate As String = FormatDateTime(Now, DateFormat.ShortDate)
        ' The three handlers below share m_nFirstCharOnPage and myRichTextBoxEx through the form's
        ' fields.
        Dim printDoc As New PrintDocument()

        Try
            AddHandler printDoc.BeginPrint, AddressOf printDoc_BeginPrint
            AddHandler printDoc.PrintPage, AddressOf printDoc_PrintPage
            AddHandler printDoc.EndPrint, AddressOf printDoc_EndPrint

            'Get data from database.
            If db.OpenCommandValueTable(databaseFilename) = True Then
                ' Cleared first so repeated prints do not stack copies of the report.
                myRichTextBoxEx.Clear()
                RTBexAppendReportHeader()
                RTBexAppendCoefficients()
                RTBexAppendCommands()
            Else
                MsgBox("btnPrintReport_Click(): Cannot open database: " + databaseFilename)
                clsGlobal.AppendToErrorLog("btnPrintReport_Click(): Cannot open database: " + databaseFilename)
            End If

            ' Closed before the dialog is shown, so the table is not held open while the user
            ' picks a printer.
            db.CloseCommandValueTable()

            PrintDialog1.Document = printDoc
            PrintDialog1.PrinterSettings = printDoc.PrinterSettings
            PrintDialog1.AllowPrintToFile = False
            ' Page ranges are turned off, which matches printDoc_PrintPage always starting from
            ' the first character.
            PrintDialog1.AllowSomePages = False

            'Show the print dialog.
            If PrintDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                printDoc.PrinterSettings = PrintDialog1.PrinterSettings
                ' Print raises BeginPrint, one PrintPage per page and then EndPrint, using the
                ' handlers attached above.
                printDoc.Print()
            End If

            ' Reached whether the dialog was accepted or cancelled.
            printDoc.Dispose()
        Catch ex As Exception
            MsgBox("btnPrintReport_Click(): " + ex.Message, , "Error")
            clsGlobal.AppendToErrorLog("btnPrintReport_Click(): " + ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Resets the cursor so each print job starts at the first character of the print copy.
    ''' </summary>
    Private Sub printDoc_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        Me.m_nFirstCharOnPage = 0
    End Sub


    Private Sub printDoc_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Try
            ' Renders as much text as fits on this page, starting at the cursor. The returned
            ' value is kept as the first character of the next page.
            Me.m_nFirstCharOnPage = myRichTextBoxEx.FormatRange(False, e, Me.m_nFirstCharOnPage, myRichTextBoxEx.TextLength)
            ' More pages are requested only while the cursor is short of the end of the text,
            ' which ends the loop once everything is rendered.
            If (Me.m_nFirstCharOnPage < myRichTextBoxEx.TextLength) Then
                e.HasMorePages = True
            Else
                e.HasMorePages = False
            End If
        Catch ex As Exception
            MsgBox("printDoc_PrintPage(): " + ex.Message, , "Error")
            clsGlobal.AppendToErrorLog("printDoc_PrintPage(): " + ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Called once after the last page, releasing what FormatRange cached during the job.
    ''' </summary>
    Private Sub printDoc_EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        ' Clean up cached information.
        myRichTextBoxEx.FormatRangeDone()
    End Sub

End Class
