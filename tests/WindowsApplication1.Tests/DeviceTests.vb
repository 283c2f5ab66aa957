Imports System.Diagnostics
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Globalization
Imports System.Reflection
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports WindowsApplication1

''' <summary>
''' The program's jobs against the serial device stand-in (stubs/SerialDevice, started here on
''' COM46, which needs root for its /dev link) and the seeded database; needs DISPLAY and
''' MONO_IOMAP=all, as the program does.
''' </summary>
Public Class DeviceTests
    Implements IDisposable

    ''' <summary>
    ''' Port number shared by the device process's arguments, SelectedDevice.COMPort,
    ''' DQSerialIO.PortNum and the /dev/ttyS link that StopDevice removes, so changing it here moves
    ''' all of them together.
    ''' </summary>
    Private Const PORT As Integer = 46
    ''' <summary>
    ''' Handle to the running python process, or Nothing when none runs; StopDevice checks this, so
    ''' it can be called any number of times.
    ''' </summary>
    Private standIn As Process
    ''' <summary>
    ''' Texts of dialogs that Answering closed without an answer; Dispose asserts this is empty, so
    ''' an unanswered message box fails the test that raised it.
    ''' </summary>
    Private ReadOnly unexpectedDialogs As New List(Of String)

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with its own device process
    ''' on default options.
    ''' </summary>
    Public Sub New()
        ' What the start-up window does first.
        CreateDQIDataFolderIfNonexistent()
        DeviceDatabase.Instance.CreateDatabaseIfNonexistent(DatabasePath())
        ' Tests that need other options call StartDevice again, which first stops this process.
        StartDevice()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The forms are copied to a list first because disposing a form removes it from
        ' Application.OpenForms, and changing a collection while enumerating it throws.
        For Each openForm As Form In Application.OpenForms.Cast(Of Form).ToList()
            openForm.Dispose()
        Next
        StopDevice()
        ' The assertion comes last, so a test with unexpected dialogs still leaves its forms
        ' disposed and the device process gone.
        Assert.Empty(unexpectedDialogs)
    End Sub

    ''' <summary>
    ''' Options become extra command-line words after --port: StartDevice("--baud", "19200") runs
    ''' "python3 &lt;dir&gt;/dqdevice.py --port 46 --baud 19200". Words are joined by single spaces
    ''' without quoting.
    ''' </summary>
    Private Sub StartDevice(ParamArray options As String())
        StopDevice()
        Dim info As New ProcessStartInfo("python3", String.Join(" ", {Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dqdevice.py"), "--port", PORT.ToString()}.Concat(options)))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        ' Only the child's environment is changed, so the python process runs without any
        ' LD_PRELOAD the test host was started with.
        info.EnvironmentVariables.Remove("LD_PRELOAD")
        standIn = Process.Start(info)
        ' Blocks until the script's first output line, so no test opens the port before the
        ' process reports it is ready.
        Assert.StartsWith("ready", standIn.StandardOutput.ReadLine())
    End Sub

    Private Sub StopDevice()
        If standIn Is Nothing Then Exit Sub
        ' Kill is only called on a running process because Kill on one that has exited throws;
        ' WaitForExit then holds the next step until the process is really gone.
        If Not standIn.HasExited Then standIn.Kill()
        standIn.WaitForExit()
        standIn = Nothing
        ' With PORT 46 this is /dev/ttyS46; File.Delete does nothing when the file is already
        ' absent.
        File.Delete("/dev/ttyS" & PORT)
    End Sub

    ''' <summary>
    ''' Runs action while a timer answers the dialogs it opens: answer gets each dialog and returns
    ''' True once it has pressed a button. Other dialogs are closed and recorded, so that a message
    ''' box fails the test instead of waiting for a click.
    ''' </summary>
    Private Sub Answering(ByVal answer As Func(Of Form, Boolean), ByVal action As Action)
        ' A WinForms timer ticks on the UI thread, and only while messages are pumped, either by
        ' an open modal dialog's own loop or by Wait's DoEvents.
        Dim watch As New Timer With {.Interval = 300}
        AddHandler watch.Tick, Sub()
                                   ' The list is a snapshot because closing a dialog changes
                                   ' OpenForms during the loop.
                                   For Each dialog As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal And f.Visible).ToList()
                                       ' With answer Nothing every modal dialog counts as
                                       ' unexpected; a False answer means it found nothing to
                                       ' press.
                                       If answer Is Nothing OrElse Not answer(dialog) Then
                                           ' When the dialog type has a private msgbox_text field,
                                           ' its value is recorded instead of the title, so the
                                           ' failure shows the message itself.
                                           Dim message = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                           unexpectedDialogs.Add(If(message Is Nothing, dialog.Text, message.GetValue(dialog)))
                                           dialog.Close()
                                       End If
                                   Next
                               End Sub
        watch.Start()
        Try
            ' The action may block inside a modal dialog; the timer keeps answering from that
            ' dialog's message loop.
            action()
        Finally
            ' Disposing in Finally stops the timer even when the action throws, so later steps are
            ' not answered by a leftover handler.
            watch.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Depth-first search through nested controls for a Button whose Text matches exactly; it
    ''' clicks the first found and returns True, or returns False when no control in the tree
    ''' matches.
    ''' </summary>
    Private Shared Function Press(ByVal dialog As Control, ByVal buttonText As String) As Boolean
        For Each child As Control In dialog.Controls
            If TypeOf child Is Button AndAlso child.Text = buttonText Then
                CType(child, Button).PerformClick()
                Return True
            End If
            If Press(child, buttonText) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Types the file name into an open-file dialog and presses Open.
    ''' </summary>
    Private Shared Function ChooseFile(ByVal dialog As Control, ByVal fileName As String) As Boolean
        For Each child As Control In dialog.Controls
            ' The editable (DropDown style) combo box is taken as the file-name box; DropDownList
            ' boxes are passed over.
            If TypeOf child Is ComboBox AndAlso CType(child, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then
                child.Text = fileName
                ' The search starts from the whole form because the Open button need not share the
                ' combo box's parent.
                Return Press(dialog.FindForm(), "Open")
            End If
            If ChooseFile(child, fileName) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Pumps messages every 20 ms so timers and form events run while polling; after 30 seconds it
    ''' asserts done once more, so a timeout fails instead of hanging.
    ''' </summary>
    Private Shared Sub Wait(ByVal done As Func(Of Boolean))
        Dim timeout As DateTime = DateTime.Now.AddSeconds(30)
        While Not done() And DateTime.Now < timeout
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.True(done())
    End Sub

    ''' <summary>
    ''' The main window on the device, as the start-up window opens it; returns once the
    ''' configuration tab lists the parameters.
    ''' </summary>
    Private Function OpenMain() As frmMain
        Dim main As New frmMain()
        ' These values match what the startup window lists for the default device in the first
        ' test: ID 01, model SMT-100A, serial 104523, firmware 2.10.
        With SelectedDevice.Instance
            .COMPort = PORT
            .BaudRate = 9600
            .DeviceID = "01"
            .DeviceType = DEV_SMT
            .FirmwareVersion = "2.10"
            .SerialNumber = "104523"
            .ModelNumber = "SMT-100A"
            .IQSupported = False
        End With
        Answering(Nothing, Sub()
                               main.Show()
                               ' The tree and the setups box fill after Show returns, so Wait
                               ' pumps messages until both are ready; dialogs opened meanwhile are
                               ' recorded as unexpected.
                               Wait(Function() main.TreeList1.Nodes.Count > 0 And main.cboSetups.Enabled)
                           End Sub)
        Return main
    End Function

    Private Shared Function NodeOf(ByVal tree As TreeList, ByVal command As String) As TreeListNode
        ' Column 0 holds the command; Single throws when the command is missing or listed twice,
        ' so each lookup also checks the tree has one row for it.
        Return tree.Nodes.Single(Function(n) n.GetValue(0) = command)
    End Function

    ''' <summary>
    ''' Types value into the command's value cell and presses Enter.
    ''' </summary>
    Private Sub Edit(ByVal main As frmMain, ByVal command As String, ByVal value As String)
        ' The next line relies on focusing an editable row leaving an editor open; the SN row in
        ' the configuration test shows a read-only row gets none.
        main.TreeList1.FocusedNode = NodeOf(main.TreeList1, command)
        main.TreeList1.ActiveEditor.EditValue = value
        ' OnKeyDown is protected on Control, so Enter is delivered through reflection on the
        ' editor; it runs under Answering so an error box raised by the write is caught.
        Answering(Nothing, Sub() GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main.TreeList1.ActiveEditor, {New KeyEventArgs(Keys.Enter)}))
    End Sub

    <Fact>
    Public Sub StartUpWindowFindsTheDeviceAtItsRateWithTheTypeTheDatabaseGivesItsFirmware()
        ' Restarts the device at 19200 baud; the last expected column shows the startup window
        ' found that rate.
        StartDevice("--baud", "19200")
        Dim startUp As New frmDetectDevices()
        startUp.Show()

        Answering(Nothing, Sub() Assert.True(startUp.FindDevicesOnPort(PORT)))

        ' Single also asserts exactly one device was found on the port.
        Dim found As ListViewItem = startUp.lvDevices.Items.Cast(Of ListViewItem).Single()
        Assert.Equal({"01", "SMT-100A", "104523", "2.10", "SMT", "19200"}, found.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
        ' Tag reads False for a device started without --iq; the next test expects True with --iq
        ' and sees it carried into SelectedDevice.IQSupported.
        Assert.False(CBool(found.Tag))
    End Sub

    <Fact>
    Public Sub DeviceWithIQSupportOpensWithTheParametersItDescribes()
        StartDevice("--iq")
        Dim startUp As New frmDetectDevices()
        startUp.Show()
        Answering(Nothing, Sub() Assert.True(startUp.FindDevicesOnPort(PORT)))
        Assert.Equal("745", startUp.lvDevices.Items(0).SubItems(4).Text)
        Assert.True(CBool(startUp.lvDevices.Items(0).Tag))

        Dim main As frmMain = Nothing
        Answering(Nothing, Sub()
                               startUp.btnOpen.PerformClick()
                               ' Single asserts that the Open button left exactly one main window
                               ' open.
                               main = Application.OpenForms.OfType(Of frmMain).Single()
                               Wait(Function() main.TreeList1.Nodes.Count > 0 And main.cboSetups.Enabled)
                           End Sub)

        Assert.True(SelectedDevice.Instance.IQSupported)
        Assert.Equal({"All parameters", "Device information"}, main.cboSetups.Items.Cast(Of String))
        Dim pi As TreeListNode = NodeOf(main.TreeList1, "PI")
        ' Columns 0 to 3 of a row are command, description, range and current value.
        Assert.Equal({"PI", "Pressure integration time (ms)", "1 - 10000", "200"}, Enumerable.Range(0, 4).Select(Function(i) pi.GetValue(i)))
        ' A 745 does not show its baud and display settings.
        Assert.DoesNotContain(main.TreeList1.Nodes, Function(n) {"BL", "BR", "DO"}.Contains(n.GetValue(0)))
    End Sub

    <Fact>
    Public Sub ConfigurationTabListsTheDeviceValuesAndKeepsOnlyWritesTheDeviceTakes()
        Dim main As frmMain = OpenMain()
        Dim tree As TreeList = main.TreeList1

        ' Group 1 of SMT_2.10 and the empty last row, with the values read from the device.
        Assert.Equal(41, tree.Nodes.Count)
        Assert.Equal("200", NodeOf(tree, "PI").GetValue(3))
        tree.FocusedNode = NodeOf(tree, "SN")
        Assert.Null(tree.ActiveEditor)

        Edit(main, "PI", "350")
        Assert.Equal("PI updated successfully.", main.ssMessage.Text)
        Assert.Equal("350", NodeOf(tree, "PI").GetValue(3))

        ' Out of the device's range: the device keeps its value, and the cell shows it again.
        Edit(main, "TI", "20000")
        ' After a rejected write the cell shows the device's 200 again, not the typed 20000.
        Assert.Equal("Error while updating TI.  Possible illegal value.", main.ssMessage.Text)
        Assert.Equal("200", NodeOf(tree, "TI").GetValue(3))

        ' Returning disposes the main window and brings the startup window back into view.
        main.btnReturnToStartup_Config.PerformClick()
        Assert.True(main.IsDisposed)
        Assert.Contains(Application.OpenForms.Cast(Of Form), Function(f) TypeOf f Is frmDetectDevices And f.Visible)
    End Sub

    <Fact>
    Public Sub MeasurementIsParsedToTheValueBeforeAnyUnitLabel()
        Dim device As New DQSerialIO()
        ' Before a port is opened, the IF report is refused with an error, not an exception.
        Assert.Equal("", device.GetIFReport(4))
        ' Success reports the refused call, so callers check it rather than catching an exception.
        Assert.False(device.Success)
        device.PortNum = PORT
        device.DevID = "01"
        Assert.True(device.OpenPort())
        Try
            device.MeasurementType = "P3"
            ' InvariantCulture keeps the decimal point from depending on the machine's locale.
            Dim plain As String = ParseMeasurementValue(device.TakeMeasurement(), New ParseData())
            Assert.InRange(Double.Parse(plain, CultureInfo.InvariantCulture), 14.6, 14.8)

            ' SetParameter returns the value the device took back, here "1"; afterwards
            ' measurements end in " psi" and must still parse to the number before it.
            Assert.Equal("1", device.SetParameter("EW", "SU", "1"))
            Dim labelled As String = device.TakeMeasurement()
            Assert.EndsWith(" psi", labelled)
            Assert.InRange(Double.Parse(ParseMeasurementValue(labelled, New ParseData()), CultureInfo.InvariantCulture), 14.6, 14.8)

            ' A timeout as long as the graph sets for long integration times measures too.
            device.MeasurementTimeoutMs = 300000
            Assert.EndsWith(" psi", device.TakeMeasurement())
            Assert.Contains("IF1=SN 104523", device.GetIFReport(4))
        Finally
            ' Closing in Finally frees the port even when an assertion fails.
            device.ClosePort()
        End Try
    End Sub

    <Fact>
    Public Sub SetupFileIsSavedAndWrittenBackToTheDevice()
        ' A folder unique to this run, so the Single file match below sees only this test's file.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "setup-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        SaveSetting("DQI3", "Settings", "SetupFilePath", folder)
        Dim main As frmMain = OpenMain()

        Answering(Function(dialog) Press(dialog, "OK"), Sub() main.SaveSetupFileToolStripMenuItem.PerformClick())
        ' Saved files are named SN<serial>_*.cfg; Single asserts exactly one was written.
        Dim saved As String = Directory.GetFiles(folder, "SN104523_*.cfg").Single()
        Dim lines As String() = File.ReadAllLines(saved)
        Assert.Contains("PI|200", lines)
        Assert.Contains("C1|-18459.12", lines)
        ' PI is changed from 200 to 321 in the file so that writing it back shows on the device.
        File.WriteAllLines(saved, lines.Select(Function(line) If(line = "PI|200", "PI|321", line)))

        ' The open-file dialog is answered by typing the path; a dialog with no file-name box gets
        ' OK pressed instead.
        Answering(Function(dialog) ChooseFile(dialog, saved) OrElse Press(dialog, "OK"), Sub() main.SetUpDeviceFromFileToolStripMenuItem.PerformClick())
        Assert.Equal("Device successfully set up from file.", main.ssMessage.Text)
        Assert.Equal("321", NodeOf(main.TreeList1, "PI").GetValue(3))
        Directory.Delete(folder, True)

        ' The root of a drive has no parent folder and takes the file too.
        Dim root As String = Path.GetPathRoot(folder)
        SaveSetting("DQI3", "Settings", "SetupFilePath", root)
        Answering(Function(dialog) Press(dialog, "OK"), Sub() main.SaveSetupFileToolStripMenuItem.PerformClick())
        ' Deleting through Single also asserts the file was written directly in the root.
        File.Delete(Directory.GetFiles(root, "SN104523_*.cfg").Single())
    End Sub

    <Fact>
    Public Sub ConfigurationReportListsTheCoefficientsOnceAndTheParameters()
        Dim main As frmMain = OpenMain()
        ' A value too long for one line wraps over several: US's nine lines pass the first page's
        ' limit of 26 lines, and the page still ends after them.
        Edit(main, "US", "0." & New String("0"c, 165) & "1")
        Dim report As New diaReport()
        Answering(Nothing, Sub() report.Show())

        ' Splitting on LF and trimming CR makes lines compare the same with LF or CRLF endings.
        Dim lines As String() = report.rtbReport.Text.Split(ControlChars.Lf).Select(Function(l) l.TrimEnd(ControlChars.Cr)).ToArray()
        Assert.Contains("PRINOZO CONFIGURATION REPORT", lines)
        Assert.Contains(lines, Function(l) l.StartsWith("  Serial Number: 104523") And l.Contains("Time: "))
        ' Filtering then comparing to one element asserts the C1 line appears exactly once, with
        ' its value and description in fixed columns.
        Assert.Equal({"  C1  -18459.12             Pressure coefficient C1"}, lines.Where(Function(l) l.StartsWith("  C1 ")))
        Assert.Contains("  PI  200                   Pressure integration time (ms)", lines)
        Assert.Contains("  UM  user                  User pressure unit label", lines)

        ' The print copy breaks its pages by counting lines.
        Answering(Function(dialog) Press(dialog, "Cancel"), Sub() report.btnPrintReport.PerformClick())
        ' The printed copy sits in a private field, read through reflection; the print dialog is
        ' cancelled.
        Dim printed As String = CType(GetType(diaReport).GetField("myRichTextBoxEx", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(report), RichTextBoxEx).Text
        lines = printed.Split(ControlChars.Lf).Select(Function(l) l.Trim()).ToArray()
        ' The page marker must come ten lines after the line where US starts: with US at index 20
        ' the marker must be at index 30.
        Assert.Equal(lines.ToList().FindIndex(Function(l) l.StartsWith("US  0.000")) + 10, Array.IndexOf(lines, "--- Page 1 ---"))
    End Sub

    <Fact>
    Public Sub PrintedReportIsPagedLineByLineToTheEndOfItsText()
        ' A bitmap's Graphics gives FormatRange a surface to measure on without a printer.
        Using box As New RichTextBoxEx(), page As New Bitmap(850, 1100), g As Graphics = Graphics.FromImage(page)
            box.Font = New Font("Courier New", 10)
            box.AppendText(String.Join(vbLf, Enumerable.Range(1, 150).Select(Function(i) "line " & i)))
            ' Margin bounds of 650 by 900 sit inside an 850 by 1100 page.
            Dim args As New PrintPageEventArgs(g, New Rectangle(100, 100, 650, 900), New Rectangle(0, 0, 850, 1100), Nothing)
            Dim pageStarts As New List(Of Integer) From {0}

            Do
                ' FormatRange with False measures without drawing and returns the index of the
                ' first character that did not fit, which is where the next page starts.
                pageStarts.Add(box.FormatRange(False, args, pageStarts.Last(), box.TextLength))
                ' Each page must advance; otherwise the loop would never end.
                Assert.True(pageStarts.Last() > pageStarts(pageStarts.Count - 2))
            Loop While pageStarts.Last() < box.TextLength

            Assert.Equal(box.TextLength, pageStarts.Last())
            Assert.InRange(pageStarts.Count - 1, 2, 4)
            ' Every start except the first and the final end-of-text index must begin a line, so
            ' no page breaks within a line.
            Assert.All(pageStarts.Skip(1).Take(pageStarts.Count - 2), Sub(start) Assert.StartsWith("line ", box.Text.Substring(start)))
        End Using
    End Sub

End Class
