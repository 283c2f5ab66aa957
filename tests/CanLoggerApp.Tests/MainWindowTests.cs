using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using CANLib;
using CanCommon;
using CanLoggerApp;
using ConfXMLFileDef;
using GraphControl;
using GUILib;
using LoadLogFileCANLib;
using Microsoft.Win32;
using Xunit;

/// <summary>
/// The main window (needs DISPLAY) with the sample project: a log player on software channel 0
/// playing sample.asc, whose frames are on channel 1, and sample.dbc bound to channel 1.
/// </summary>
public class MainWindowTests : IDisposable
{
    private const BindingFlags Any = BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public;
    private readonly string _dir = Path.Combine(Path.GetTempPath(), "CanLoggerAppTests" + Guid.NewGuid().ToString("N"));
    private readonly List<CanPc> _forms = new List<CanPc>();

    public MainWindowTests()
    {
        Directory.CreateDirectory(_dir);
        foreach (string file in Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data")))
        {
            File.Copy(file, Path.Combine(_dir, Path.GetFileName(file)));
        }
    }

    public void Dispose()
    {
        foreach (CanPc form in _forms)
        {
            // Off the bus and taken as saved, so closing asks nothing.
            Call(form, "GoOffBus");
            Call(form, "MakeCopyOfTheActiveProject");
            form.Close();
        }
        Directory.Delete(_dir, true);
    }

    private static object Get(object target, string name)
    {
        return typeof(CanPc).GetField(name, Any).GetValue(target);
    }

    private static object Call(object target, string name, params object[] args)
    {
        return typeof(CanPc).GetMethod(name, Any).Invoke(target, args);
    }

    /// <summary>
    /// A row as the view draws it; the view is drawn first, as values show from its next paint.
    /// </summary>
    private static string[] Row(object view, int row)
    {
        ((Control)view).Refresh();
        MethodInfo printable = view.GetType().GetMethod("GetPrintableData", Any);
        return (string[])printable.Invoke(view, new object[] { row, 16 });
    }

    private static void Pump(int milliseconds, Func<bool> done = null)
    {
        Stopwatch watch = Stopwatch.StartNew();
        while (watch.ElapsedMilliseconds < milliseconds && (done == null || !done()))
        {
            Application.DoEvents();
            System.Threading.Thread.Sleep(20);
        }
    }

    /// <summary>
    /// Starts the window as Main leaves it: the project and the tabs=, deftab= and onbus= values
    /// in the static fields that CanPc_Load reads.
    /// </summary>
    private CanPc Start(string project, string tabs = "", string defaultTab = "", string onBus = "")
    {
        typeof(CanPc).GetField("_cmlProjectFileName", Any).SetValue(null, project);
        typeof(CanPc).GetField("cmdlineTabs", Any).SetValue(null, tabs);
        typeof(CanPc).GetField("cmdlineDeftab", Any).SetValue(null, defaultTab);
        typeof(CanPc).GetField("cmdlineOnbus", Any).SetValue(null, onBus);
        CanPc form = new CanPc();
        _forms.Add(form);
        form.Show();
        Pump(200);
        return form;
    }

    private static cantrace_config Settings(CanPc form)
    {
        cantrace_config config = new cantrace_config(Path.GetTempPath());
        Call(form, "CopySettingsToParser", config);
        return config;
    }

    private static TabPage Page(CanPc form, string name)
    {
        return (TabPage)Get(form, name);
    }

    private static DataGridView SendGrid(CanPc form, string name = "ui_senddataGridView")
    {
        return (DataGridView)typeof(SendGridView).GetField(name, Any).GetValue(Get(form, "ui_sendGridView"));
    }

    /// <summary>
    /// A click on a cell as the mouse gives it, then the window runs on.
    /// </summary>
    private static void Click(DataGridView grid, string column, int row)
    {
        Rectangle cell = grid.GetCellDisplayRectangle(grid.Columns[column].Index, row, false);
        var click = new MouseEventArgs(MouseButtons.Left, 1, cell.X + cell.Width / 2, cell.Y + cell.Height / 2, 0);
        typeof(Control).GetMethod("OnMouseDown", Any).Invoke(grid, new object[] { click });
        typeof(Control).GetMethod("OnMouseUp", Any).Invoke(grid, new object[] { click });
        typeof(Control).GetMethod("OnMouseClick", Any).Invoke(grid, new object[] { click });
        Pump(50);
    }

    /// <summary>
    /// The trace's lines as it shows them: ID, channel, flags, DLC, data, ...
    /// </summary>
    private static List<string[]> Trace(CanPc form)
    {
        var lines = new List<string[]>();
        for (string[] line; (line = Row(Get(form, "ui_TraceListView"), lines.Count)) != null; )
        {
            lines.Add(line);
        }
        return lines;
    }

    private static bool Traced(CanPc form, string id, string channel, string data = null)
    {
        return Trace(form).Any(l => l[0] == id && l[1] == channel && (data == null || l[4].Trim() == data));
    }

    [Fact]
    public void ProjectSavedAsOpensAgainTheSame()
    {
        CanPc form = Start(Path.Combine(_dir, "sample.cantrace"));
        var devices = (List<IDevice>)Get(form, "_CANDevicesList");
        LoadLogFileDevice player = Assert.IsType<LoadLogFileDevice>(devices[0]);
        Assert.True(player.isActive && player.LoopPlayback && player.RealTimeLogPlayBack);
        Assert.True(File.Exists(player.LogFileName));
        Assert.IsType<UnAssignedDevice>(devices[1]);
        Assert.Equal("sample", DataBasesManager.Instance.GetDatabaseName(0x100, 1));

        // Layout changed before saving: side by side, statistics hidden, pause buffer resized.
        var grid = (TabGrid)Get(form, "_tabGrid");
        grid.SetMode(TabGridMode.TwoVertical);
        Call(form, "ui_tabMenuItem_Click", Get(form, "ui_statisticsTabMenuItem"), EventArgs.Empty);
        typeof(CanPc).GetField("_pauseMaxLength", Any).SetValue(form, 1234);
        Assert.True((bool)Call(form, "ActiveProjectWasChanged"));
        cantrace_config saved = Settings(form);

        string copy = Path.Combine(_dir, "copy.cantrace");
        Assert.True(form.SaveXmlFile(copy));
        Assert.False((bool)Call(form, "ActiveProjectWasChanged"));
        Assert.Contains(@".\sample.asc", File.ReadAllText(copy).Replace("./", @".\"));

        CanPc again = Start(copy);
        cantrace_config reopened = Settings(again);
        Assert.True(saved.isSameAs(reopened));
        Assert.Equal(TabGridMode.TwoVertical, ((TabGrid)Get(again, "_tabGrid")).Mode);
        Assert.DoesNotContain(Page(again, "ui_tabStatistic"), (IList<TabPage>)Call(again, "ActiveTabPages"));
        Assert.Equal(1234, Get(again, "_pauseMaxLength"));
        Assert.Equal(copy, Get(again, "_projectFilePath"));

        // Saved in a folder beside it whose name the files' folder name begins with, the files
        // keep their whole paths.
        string sibling = _dir.Substring(0, _dir.Length - 1);
        Directory.CreateDirectory(sibling);
        Assert.True(again.SaveXmlFile(Path.Combine(sibling, "copy.cantrace")));
        string text = File.ReadAllText(Path.Combine(sibling, "copy.cantrace"));
        Directory.Delete(sibling, true);
        Assert.Contains("<LOGFILENAME>" + _dir, text);

        // Saved where no file can be written (its folder's path), Save shows the error and no
        // success, and Open keeps the changed project instead of asking for a file. A project
        // file that can't be read is shown as an error when opened from the menu.
        var boxes = new List<string>();
        string openFile = null;
        var answer = new Timer { Interval = 50 };
        answer.Tick += (sender, e) =>
        {
            foreach (Form shown in Application.OpenForms.Cast<Form>().Where(f => f.Visible && !(f is CanPc) && !(f is FloatingTabForm)).ToList())
            {
                var controls = new List<Control> { shown };
                for (int i = 0; i < controls.Count; i++)
                {
                    controls.AddRange(controls[i].Controls.Cast<Control>());
                }
                boxes.Add(shown.Text);
                if (shown.Text == "Open" && openFile != null)
                {
                    controls.OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown).Text = openFile;
                    controls.OfType<Button>().First(b => b.Text == "Open").PerformClick();
                }
                else if (shown.Text == "Open Project")
                {
                    controls.OfType<Button>().First(b => b.Text.Replace("&", "") == "Yes").PerformClick();
                }
                else
                {
                    shown.Close();
                }
            }
        };
        answer.Start();
        typeof(CanPc).GetField("_projectFilePath", Any).SetValue(again, _dir);
        Call(again, "Save", null, EventArgs.Empty);
        Assert.Equal(new[] { "Error saving" }, boxes);
        typeof(CanPc).GetField("_pauseMaxLength", Any).SetValue(again, 4321);
        Call(again, "OpenProjMenuItem_Click", null, EventArgs.Empty);
        Assert.Equal(new[] { "Error saving", "Open Project", "Error saving" }, boxes);
        Assert.Equal(4321, Get(again, "_pauseMaxLength"));

        // The file dialog opens on the desktop folder, which a fresh home lacks.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory));
        openFile = Path.Combine(_dir, "bad.cantrace");
        File.WriteAllLines(openFile, File.ReadAllLines(Path.Combine(_dir, "sample.cantrace")).Where(l => !l.Contains("<LOGFILENAME>")));
        Call(again, "MakeCopyOfTheActiveProject");
        boxes.Clear();
        Call(again, "OpenProjMenuItem_Click", null, EventArgs.Empty);
        answer.Stop();
        Assert.Equal(new[] { "Open", "Error Opening Project" }, boxes);
    }

    // Floating the selected tab shows its page in its own window and the next tab's page in the
    // main window; docking it back, then hiding and showing it from the View menu, shows the
    // selected page, and only that one.
    [Fact]
    public void FloatedDockedHiddenAndShownTabShowsItsPage()
    {
        CanPc form = Start(Path.Combine(_dir, "sample.cantrace"), "", "trace");
        var grid = (TabGrid)Get(form, "_tabGrid");
        TabPage trace = Page(form, "ui_tabTrace");
        Func<bool> selectedAloneShows = () => grid.ActiveSection.TabPages.Cast<TabPage>().All(p => p.Visible == (p == grid.SelectedTab));
        Assert.Same(trace, grid.SelectedTab);

        Call(form, "ui_buttonFloatCurrentTab_Click", form, EventArgs.Empty);
        Pump(200);
        Form floating = trace.FindForm();
        Assert.NotSame(form, floating);
        Assert.True(floating.Bounds.Contains(trace.PointToScreen(System.Drawing.Point.Empty)));
        Assert.True(selectedAloneShows());

        Call(form, "ui_buttonDockAllTabs_Click", form, EventArgs.Empty);
        Assert.Same(trace, grid.SelectedTab);
        Assert.True(selectedAloneShows());
        foreach (bool shown in new[] { false, true })
        {
            Call(form, "ui_tabMenuItem_Popup", form, EventArgs.Empty);
            Call(form, "ui_tabMenuItem_Click", Get(form, "ui_traceTabMenuItem"), EventArgs.Empty);
            Assert.Equal(shown, grid.SelectedTab == trace);
            Assert.True(selectedAloneShows());
        }
    }

    // The graph tab floated and docked back shows its plot as wide as before (the tab control
    // lays the page out while it is hidden, where Mono's splitter panel reads 0 wide).
    [Fact]
    public void FloatedAndDockedGraphKeepsItsPlotWidth()
    {
        CanPc form = Start(Path.Combine(_dir, "sample.cantrace"), "", "graph");
        var plot = (Control)typeof(PlotControl).GetField("ui_graphViewPlotComponent", Any).GetValue(Get(form, "ui_graphCtrl"));
        int width = plot.Width;
        Call(form, "ui_buttonFloatCurrentTab_Click", form, EventArgs.Empty);
        Pump(200);
        Call(form, "ui_buttonDockAllTabs_Click", form, EventArgs.Empty);
        Pump(200);
        Assert.Equal(width, plot.Width);
    }

    /// <summary>
    /// A mouse click on a grid cell (column -1: the row header) as the grid gets it.
    /// </summary>
    private static void Click(DataGridView grid, int column, int row)
    {
        System.Drawing.Rectangle cell = grid.GetCellDisplayRectangle(column, row, false);
        var click = new MouseEventArgs(MouseButtons.Left, 1, cell.X + cell.Width / 2, cell.Y + cell.Height / 2, 0);
        foreach (string name in new[] { "OnMouseDown", "OnMouseClick", "OnMouseUp" })
        {
            typeof(DataGridView).GetMethod(name, Any, null, new[] { typeof(MouseEventArgs) }, null).Invoke(grid, new object[] { click });
        }
    }

    // Tools > Associate Databases on the sample project, which has one database: a click keeps
    // its name, and opening and leaving its channel cell its channel. A DBC browsed to on the new
    // row comes in as one row, named after its file, on the default channel 1, whose cells take
    // clicks; of two such, the one not current is removed. OK loads the rows, and the project
    // saved and opened again has them under their names and channels.
    [Fact]
    public void DatabasesAddedAndRemovedInTheDialogComeBackWithTheProject()
    {
        CanPc form = Start(Path.Combine(_dir, "sample.cantrace"));
        File.Copy(Path.Combine(_dir, "sample.dbc"), Path.Combine(_dir, "powertrain.dbc"));
        File.Copy(Path.Combine(_dir, "sample.dbc"), Path.Combine(_dir, "body.dbc"));
        // The reminder on closing was answered "don't inform me again" before.
        using (RegistryKey key = Registry.CurrentUser.CreateSubKey("SOFTWARE\\CanCommon\\dbcassigninfo"))
        {
            key.SetValue("DontShowAgain", (int)DialogResult.OK);
        }
        // The file dialog gets the next file; an error box is noted and closed.
        var files = new Queue<string>(new[] { "powertrain.dbc", "body.dbc" });
        var errors = new List<string>();
        var answer = new Timer { Interval = 50 };
        answer.Tick += (sender, e) =>
        {
            foreach (Form shown in Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToList())
            {
                var controls = new List<Control> { shown };
                for (int i = 0; i < controls.Count; i++)
                {
                    controls.AddRange(controls[i].Controls.Cast<Control>());
                }
                if (shown.Text == "Open Database File")
                {
                    controls.OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown).Text = Path.Combine(_dir, files.Dequeue());
                    controls.OfType<Button>().First(b => b.Text == "Open").PerformClick();
                }
                else if (shown.Text.StartsWith("Error"))
                {
                    errors.Add(shown.Text);
                    shown.Close();
                }
            }
        };
        answer.Start();
        DataBasesForm dialog = null;
        CanLoggerApp.Tests.MainWindow.Answer<DataBasesForm>(shown =>
        {
            dialog = shown;
            // The file dialog opens in the test's folder, not in the last folder Mono remembers,
            // which another test may have deleted.
            ((OpenFileDialog)typeof(DataBasesForm).GetField("openFileDialog", Any).GetValue(dialog)).InitialDirectory = _dir;
            var grid = (DataGridView)dialog.Controls["ui_AssocDatabases"];
            try
            {
                Click(grid, 1, 0);
                Click(grid, 4, 0);
                Click(grid, 2, 1);
                Click(grid, 4, 1);
                Click(grid, 2, 2);
                Click(grid, 0, 1);
                Click(grid, -1, 2);
                dialog.ContextMenu.MenuItems[0].PerformClick();
                Click(grid, 1, 0);
                ((Button)dialog.Controls["Okbutton"]).PerformClick();
            }
            catch (Exception ex)
            {
                errors.Add(ex.ToString());
                dialog.Close();
            }
        });
        Call(form, "AssociateDatabaseForm");
        answer.Stop();

        Assert.Empty(errors);
        Assert.Equal(new[] { "sample", "powertrain" }, dialog.GetDBCList().Select(d => d.DatabaseName));
        Func<IEnumerable<string>> loaded = () => DataBasesManager.Instance.GetDatabaseGridObjList().Select(d => d.DatabaseName + " " + d.SoftwareChannel);
        Assert.Equal(new[] { "sample 1", "powertrain 1" }, loaded());
        string copy = Path.Combine(_dir, "copy.cantrace");
        Assert.True(form.SaveXmlFile(copy));
        Assert.Contains("<NAME>powertrain</NAME>", File.ReadAllText(copy));
        Start(copy);
        Assert.Equal(new[] { "sample 1", "powertrain 1" }, loaded());
    }

    [Fact]
    public void CommandLineTabsDefaultTabAndOnBusPlayTheFile()
    {
        CanPc form = Start(Path.Combine(_dir, "sample.cantrace"), "Trace, data,graph", "DATA", "1");
        var shown = (IList<TabPage>)Call(form, "ActiveTabPages");
        Assert.Equal(new[] { "ui_tabTrace", "ui_tabData", "ui_tabGraph" }, shown.Select(p => p.Name));
        Assert.Same(Page(form, "ui_tabData"), Call(form, "SelectedDockedTab"));
        Assert.True((bool)Get(form, "_isOnBus"));

        // The player plays sample.asc in real time: the views fill as it goes.
        var graph = (PlotControl)Get(form, "ui_graphCtrl");
        object trace = Get(form, "ui_TraceListView");
        object data = Get(form, "ui_dataListView");
        Pump(5000, () => Row(data, 1)[1].EndsWith("rpm") && graph.GetDBCSignalList().All(s => s.CurrentValue > 0));
        Assert.Equal("1", Row(trace, 0)[1]);
        Assert.Contains(Row(trace, 0)[8], new[] { "EngineData", "VehicleData" });
        Assert.EndsWith("rpm", Row(data, 1)[1]);
        Assert.All(graph.GetDBCSignalList(), s => Assert.True(s.CurrentValue > 0));
        Assert.Equal("Playing", ((ToolStripStatusLabel)Get(form, "toolStripStatusLabelPlaybackState")).Text);

        Call(form, "GoOnOffBus_Click", form, EventArgs.Empty);
        Assert.False((bool)Get(form, "_isOnBus"));
        Assert.False(((List<IDevice>)Get(form, "_CANDevicesList"))[0].isOnBus);
    }

    // A project whose database file is missing opens without it: its graph signals keep the
    // names the project saved, and the file plays into the trace.
    [Fact]
    public void ProjectWithMissingDatabaseOpensAndPlays()
    {
        string project = Path.Combine(_dir, "sample.cantrace");
        File.WriteAllText(project, File.ReadAllText(project).Replace(@".\sample.dbc", @".\missing.dbc"));
        using (var window = new CanLoggerApp.Tests.MainWindow())
        {
            window.Form.OpenXmlFile(project);
            var graph = window.Get<PlotControl>("ui_graphCtrl");
            Assert.Equal(new[] { "EngineData.EngineSpeed", "VehicleData.VehicleSpeed" }, graph.GetDBCSignalList().Select(s => s.SignalFullName));
            window.UseDevices(CanLoggerApp.Tests.MainWindow.Player());
            window.PlayToEnd();
            Assert.True(Traced(window.Form, "0x100", "1"));
        }
    }

    [Fact]
    public void FrameReachesEachViewAndTheStatisticsAndWaitsWhilePaused()
    {
        CanPc form = Start(Path.Combine(_dir, "sample.cantrace"));
        // On the bus as far as the window goes, with no device started.
        typeof(CanPc).GetField("_isOnBus", Any).SetValue(form, true);
        Call(form, "SetOnOffBusControls", true);
        CanMessageData Frame(ushort rpmRaw, double time)
        {
            var frame = new CanMessageData { CanId_32bit = 0x100, Dlc = 8, SoftwareChannel = 1, Time = time, TXRX = "Rx" };
            frame.CanData[0] = (byte)rpmRaw;
            frame.CanData[1] = (byte)(rpmRaw >> 8);
            frame.CanData[2] = 100;
            return frame;
        }

        Call(form, "ProcessNewMessage", Frame(4000, 0.5));
        Pump(300);
        object trace = Get(form, "ui_TraceListView");
        object data = Get(form, "ui_dataListView");
        var graph = (PlotControl)Get(form, "ui_graphCtrl");
        Assert.Equal(new[] { "0x100", "1" }, Row(trace, 0).Take(2));
        Call(form, "SelectTab", Page(form, "ui_tabData"));
        Pump(1000, () => Row(data, 1)[1] == "1000 rpm");
        Assert.Equal("1000 rpm", Row(data, 1)[1]);
        Assert.Equal(1000, graph.GetDBCSignalList().Single(s => s.SignalName == "EngineSpeed").CurrentValue);
        object statistics = Get(form, "ui_statisticView");
        Call(form, "SelectTab", Page(form, "ui_tabStatistic"));
        // Published once a second: channel 1 with its one standard frame.
        Pump(2500, () => Row(statistics, 0) != null);
        Assert.Equal(new[] { "1", "1" }, Row(statistics, 0).Where((cell, i) => i == 0 || i == 7));

        // Paused: the views keep the old value, the buffer keeps only the newest two frames,
        // and resuming shows them.
        Func<double> engineSpeed = () => graph.GetDBCSignalList().Single(s => s.SignalName == "EngineSpeed").CurrentValue;
        typeof(CanPc).GetField("_pauseMaxLength", Any).SetValue(form, 2);
        Call(form, "PauseTrace");
        Call(form, "ProcessNewMessage", Frame(8000, 0.6));
        Call(form, "ProcessNewMessage", Frame(8004, 0.7));
        Call(form, "ProcessNewMessage", Frame(8008, 0.8));
        Pump(300);
        Assert.Equal(1000, engineSpeed());
        Assert.Equal(new[] { 8004, 8008 }, ((Queue<CanMessageData>)Get(form, "_pauseBuffer")).Select(f => f.CanData[0] | f.CanData[1] << 8));
        Call(form, "ResumeTrace");
        Assert.Equal(2002, engineSpeed());
        Call(form, "SelectTab", Page(form, "ui_tabData"));
        Pump(1000, () => Row(data, 1)[1] == "2002 rpm");
        Assert.Equal("2002 rpm", Row(data, 1)[1]);
    }

    // Two channels' receive threads hand in frames at the same time while the graph has
    // signals: each frame reaches the views, none throws.
    [Fact]
    public void FramesOfTwoChannelsReachTheGraphAtOnce()
    {
        CanPc form = Start(Path.Combine(_dir, "sample.cantrace"));
        typeof(CanPc).GetField("_isOnBus", Any).SetValue(form, true);
        Call(form, "SetOnOffBusControls", true);
        var errors = new System.Collections.Concurrent.ConcurrentQueue<Exception>();
        var channels = new[] { 1, 2 }.Select(channel => new System.Threading.Thread(() =>
        {
            try
            {
                // The odd frames' ids are new to the graph's cache; 0x100 carries EngineSpeed.
                for (int i = 1; i <= 2000; i++)
                {
                    var frame = new CanMessageData { CanId_32bit = (uint)(i % 2 == 0 ? 0x100 : 0x400 + i), Dlc = 8, SoftwareChannel = channel, Time = i * 0.001, TXRX = "Rx" };
                    frame.CanData[0] = (byte)i;
                    Call(form, "ProcessNewMessage", frame);
                }
            }
            catch (Exception ex)
            {
                errors.Enqueue(ex);
            }
        }) { IsBackground = true }).ToList();
        channels.ForEach(t => t.Start());
        Assert.All(channels, t => Assert.True(t.Join(TimeSpan.FromSeconds(30))));
        Assert.Empty(errors);
        Assert.Equal(2000 % 256 / 4.0, ((PlotControl)Get(form, "ui_graphCtrl")).GetDBCSignalList().Single(s => s.SignalName == "EngineSpeed").CurrentValue);
    }

    /// <summary>
    /// send.cantrace: the loopback adapter's three channels on software channels 1 to 3 and rows
    /// in the Send tab. The rows come back with the project, their Send buttons open on bus, and
    /// a row sent once and a cyclic one reach the trace on the receiving channel 2.
    /// </summary>
    [Fact]
    public void SendTabRowsOfTheProjectGoOutOnceAndCyclically()
    {
        CanPc form = Start(Path.Combine(_dir, "send.cantrace"));
        Call(form, "SelectTab", Page(form, "ui_tabSend"));
        DataGridView grid = SendGrid(form);
        Assert.Equal(new[] { "once", "cyclic", "BAM", "RTS/CTS to 0x20", "CTS from 0x20", "end of message ack from 0x20", null },
            grid.Rows.Cast<DataGridViewRow>().Select(r => (string)r.Cells["ui_CommentsColumn"].Value));
        Assert.True(grid["ui_sendButtonColumn", 0].ReadOnly);

        Call(form, "GoOnOffBus_Click", form, EventArgs.Empty);
        Assert.False(grid["ui_sendButtonColumn", 0].ReadOnly);
        Click(grid, "ui_sendButtonColumn", 0);
        Click(grid, "ui_sendButtonColumn", 1);
        Pump(3000, () => Trace(form).Count(l => l[0] == "0x124" && l[1] == "2") >= 5);
        Click(grid, "ui_sendButtonColumn", 1);
        Assert.Equal("Send", grid["ui_sendButtonColumn", 1].Value);
        Assert.True(Traced(form, "0x123", "2", "11 22 33 44"));
        Assert.True(Trace(form).Count(l => l[0] == "0x124" && l[1] == "2" && l[4].Trim() == "AA BB") >= 5);
    }

    /// <summary>
    /// Remove takes the selected row out of the grid and out of the saved project; the other rows
    /// keep their values.
    /// </summary>
    [Fact]
    public void RemovedSendRowLeavesTheGridAndTheProject()
    {
        CanPc form = Start(Path.Combine(_dir, "send.cantrace"));
        Call(form, "SelectTab", Page(form, "ui_tabSend"));
        DataGridView grid = SendGrid(form);
        Rectangle header = grid.GetCellDisplayRectangle(-1, 1, false);
        var click = new MouseEventArgs(MouseButtons.Left, 1, header.X + header.Width / 2, header.Y + header.Height / 2, 0);
        typeof(Control).GetMethod("OnMouseDown", Any).Invoke(grid, new object[] { click });
        typeof(Control).GetMethod("OnMouseUp", Any).Invoke(grid, new object[] { click });
        ((SendGridView)Get(form, "ui_sendGridView")).ToolBarRemoveMessage();
        Pump(100);

        var comments = new[] { "once", "BAM", "RTS/CTS to 0x20", "CTS from 0x20", "end of message ack from 0x20" };
        Assert.Equal(comments.Concat(new string[] { null }), grid.Rows.Cast<DataGridViewRow>().Select(r => (string)r.Cells["ui_CommentsColumn"].Value));
        Assert.Equal(comments, Settings(form)._sendtabframe.cansendframeList.Select(f => f.Comment));
    }

    /// <summary>
    /// The Send tab selected at start-up (deftab=send): the first row keeps its project's
    /// channel, also once another cell is clicked, and its Send button opens on bus.
    /// </summary>
    [Fact]
    public void SendTabShownAtStartUpKeepsTheRowsChannel()
    {
        // The tab the user left selected is the Trace tab, so the Send tab comes up in Load.
        var settings = (System.Configuration.ApplicationSettingsBase)typeof(CanPc).Assembly.GetType("CanLoggerApp.Properties.Settings").GetProperty("Default").GetValue(null);
        settings["cantrace_tab_view_selected_index"] = 0;
        CanPc form = Start(Path.Combine(_dir, "send.cantrace"), defaultTab: "send");
        Call(form, "GoOnOffBus_Click", form, EventArgs.Empty);
        DataGridView grid = SendGrid(form);
        Assert.False(grid["ui_sendButtonColumn", 0].ReadOnly);
        Click(grid, "ui_CommentsColumn", 1);
        Assert.Equal("1", grid["ui_SoftwareChannelColmun", 0].Value);
        Assert.Equal(1, Settings(form)._sendtabframe.cansendframeList[0].Channel);
    }

    /// <summary>
    /// A frame typed in the new row, in the hex number base: the row is added once, the channel
    /// and DLC drop-downs keep what they show, and the frame reaches channel 2. An identifier too
    /// large for its number format and an empty data byte are read as 0, as the grid parses them.
    /// </summary>
    [Fact]
    public void FrameTypedInTheNewRowReachesTheReceivingChannel()
    {
        CanPc form = Start(Path.Combine(_dir, "send.cantrace"));
        Call(form, "SelectTab", Page(form, "ui_tabSend"));
        Call(form, "GoOnOffBus_Click", form, EventArgs.Empty);
        DataGridView grid = SendGrid(form);
        Action<string, string> type = (column, text) =>
        {
            Click(grid, column, 6);
            grid.EditingControl.Text = text;
        };
        Click(grid, "ui_SoftwareChannelColmun", 6);
        Assert.Equal(8, grid.Rows.Count);
        ((ComboBox)grid.EditingControl).SelectedItem = "1";
        type("ui_dlcColumn", "3");
        type("ui_IdentifierColumn", "FFFFFFFFFF");
        type("ui_data00Column", "12");
        Click(grid, "ui_IdentifierColumn", 6);
        Assert.Equal("0", grid["ui_IdentifierColumn", 6].FormattedValue);
        grid.EditingControl.Text = "7FE";
        type("ui_data01Column", "");
        type("ui_data02Column", "AB");
        Click(grid, "ui_SoftwareChannelColmun", 6);
        Click(grid, "ui_dlcColumn", 6);
        Click(grid, "ui_sendButtonColumn", 6);

        Pump(2000, () => Traced(form, "0x7FE", "2"));
        Assert.True(Traced(form, "0x7FE", "2", "12 00 AB"));
        Assert.Equal(8, grid.Rows.Count);
    }

    /// <summary>
    /// J1939 rows of 20 bytes from send.dbc: the broadcast one carries its signals' values, the
    /// one to address 0x20 waits for the clear-to-send frames the CTS row sends from channel 3.
    /// Both come out whole on the receiving channel 2, the second after the acknowledgement.
    /// </summary>
    [Fact]
    public void J1939RowsLongerThanEightBytesGoOutAsBamAndRtsCts()
    {
        CanPc form = Start(Path.Combine(_dir, "send.cantrace"));
        Call(form, "SelectTab", Page(form, "ui_tabSend"));
        Call(form, "GoOnOffBus_Click", form, EventArgs.Empty);
        DataGridView grid = SendGrid(form);
        Click(grid, "ui_MessageNameColumn", 2);
        DataGridView signals = SendGrid(form, "ui_dgSignalsGridView");
        signals["ui_physValueColumn", 0].Value = "171";
        signals["ui_physValueColumn", 1].Value = "205";
        Click(grid, "ui_sendButtonColumn", 2);
        Pump(3000, () => Traced(form, "0x18FECA10x", "2"));
        Assert.True(Traced(form, "0x18FECA10x", "2", "AB" + string.Concat(Enumerable.Repeat(" 00", 18)) + " CD"));

        Click(grid, "ui_sendButtonColumn", 4);
        Click(grid, "ui_sendButtonColumn", 3);
        Pump(3000, () => Traced(form, "0x18EB2010x", "2", "03 00 00 00 00 00 00 00"));
        Click(grid, "ui_sendButtonColumn", 5);
        Click(grid, "ui_sendButtonColumn", 4);
        Pump(3000, () => Traced(form, "0x18EF2010x", "2"));
        Assert.True(Traced(form, "0x18EF2010x", "2", string.Join(" ", Enumerable.Repeat("00", 20))));
        Assert.False(Traced(form, "0x18EF2010x", "1"));
    }
}
