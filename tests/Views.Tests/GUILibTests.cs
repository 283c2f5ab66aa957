/*
 * Puts the data, trace and statistics views on a shown form and feeds them frames and statistics
 * the way the main window does, then reads back the text each row would draw. Nested subclasses
 * make the views' protected row text and trace buffer reachable. Host docks a view into a form and
 * shows it, and disposing the form ends each test.
 */
using System.Linq;
using System.Windows.Forms;
using CANLib;
using CanCommon;
using DBCReader;
using GUILib;
using GUILib.NSDataListView;
using GUILib.NSTraceListView;
using Xunit;

/// <summary>
/// The trace, data and statistics views on a form (needs DISPLAY), fed as the main window
/// feeds them.
/// </summary>
public class GUILibTests
{
    private class ShownDataListView : DataListView
    {
        public string[] Row(int i) { return GetPrintableData(i, 16); }
    }

    private class ShownTraceListView : CTraceListView
    {
        public string[] Row(int i) { return GetPrintableData(i, 16); }
        public CanMessageData Line(int i) { return _viewListBuffer.GetCANMessageFromFixedView(i); }
        public void Click(int x, int y) { OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0)); }
    }

    private class ShownStatisticView : StatisticView
    {
        public string[] Row(int i) { return GetPrintableData(i, 10); }
    }

    /// <summary>
    /// Showing the form creates the view's window before any frames are sent.
    /// </summary>
    private static Form Host(Control view)
    {
        Form host = new Form { Width = 900, Height = 400 };
        view.Dock = DockStyle.Fill;
        host.Controls.Add(view);
        host.Show();
        return host;
    }

    [Fact]
    public void DataViewDecodesPhysicalAndSymbolicValues()
    {
        Databases.Load();
        CCanMessageObject engine = DataBasesManager.Instance.GetMessageFromMessageList(0x100, 1);
        ShownDataListView view = new ShownDataListView();
        using (Host(view))
        {
            // Each DBCSignal binds one Engine signal to database Engine and channel 1, so only
            // those frames change the rows.
            view.UpdateSignalList(engine.SIGNALOBJLIST.Select(s => new DBCSignal("Engine", 1, engine, s)).ToList());
            view.SendCANFrame(Databases.Frame(0x100, 1, 0.5, 0xE8, 0x03, 0x01, 0x2A));
            // Another channel's frame of the same id changes nothing.
            view.SendCANFrame(Databases.Frame(0x100, 2, 0.6, 0x00, 0x00, 0x02, 0x00));
            view.Refresh();

            // Rows come in name order here, unlike the database's Speed, Gear, Temp order. Gear's
            // raw 1 shows as its description First, and Speed's raw 0x03E8 (1000) shows as 100
            // km/h.
            Assert.Equal(new[] { "Gear", "First", "0x01", "1" }, view.Row(0));
            Assert.Equal(new[] { "Speed", "100 km/h", "0x03E8", "1" }, view.Row(1));
            Assert.Equal(new[] { "Temp", "2 degC", "0x2A", "1" }, view.Row(2));
        }
    }

    [Fact]
    public void TraceViewShowsDecodedSignalsInFixedView()
    {
        Databases.Load();
        ShownTraceListView view = new ShownTraceListView();
        using (Host(view))
        {
            // Fixed view keeps one line per id, so the second 0x100 frame updates the first line
            // and 0x333 takes the second.
            view.ChangeFixedView();
            view.SendCANFrame(Databases.Frame(0x100, 1, 0.5, 0xE8, 0x03, 0x01, 0x2A));
            view.SendCANFrame(Databases.Frame(0x100, 1, 1.5, 0xE8, 0x03, 0x02, 0x2A));
            view.SendCANFrame(Databases.Frame(0x333, 1, 1.6, 0x01));
            view.Refresh();
            // The line holds the later frame's bytes and its time 1.5000, and the database name
            // Engine sits in the ninth cell.
            Assert.Equal(new[] { "0x100", "1", "", "8", "E8 03 02 2A 00 00 00 00 ", "1.5000", "2", null, "Engine" }, view.Row(0).Take(9));
            Assert.Equal("0x333", view.Row(1)[0]);

            // A click on the frame's line opens its signals beneath it: three rows for Engine.
            CanMessageData line = view.Line(0);
            // An unexpanded line spans no signal rows.
            Assert.Equal(line.Upper, line.Lower);
            // A point 5 pixels below the column headers lies in the first line.
            view.Click(5, view.ColumnHeaders.Bottom + 5);
            view.Refresh();
            line = view.Line(0);
            Assert.True(line.isExpanded);
            // Once expanded, the line covers its three signal rows, so the 0x333 line moves down
            // to row 4.
            Assert.Equal(3, line.Lower - line.Upper);
            Assert.Equal(4, view.Line(4).Upper);
        }
    }

    [Fact]
    public void StatisticViewShowsEachChannelsCounters()
    {
        ShownStatisticView statistics = new ShownStatisticView();
        using (Host(statistics))
        {
            StatisticCounter counter = new StatisticCounter();
            statistics.SetCounter(counter);
            CanBusStatisticInfo info = new CanBusStatisticInfo { SoftwareChannel = 2, BusLoad = 12.5, StdTotalFrames = 40 };
            statistics.SendCANBusStatistic(info);
            statistics.SendCANBusStatistic(new CanBusStatisticInfo { SoftwareChannel = 1 });
            statistics.Refresh();
            // Channel 1 was sent second yet is row 0, so rows follow channel order.
            Assert.Equal("1", statistics.Row(0)[0]);
            // The load shows one decimal in the current culture, followed by a percent sign.
            Assert.Equal(new[] { "2", 12.5.ToString("0.0") + " %" }, statistics.Row(1).Take(2));
            Assert.Equal("40", statistics.Row(1)[7]);

            // Clear Values empties the view; the counter starts again from zero.
            statistics.ToolbarClearValues();
            statistics.Refresh();
            Assert.Null(statistics.Row(0));
        }
    }
}
