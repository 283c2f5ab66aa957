/*
 * Checks the loaded DBC database, the per-message CSV logger, the bus statistics counter and the
 * physical value presenter. Databases.Load puts Data/engine.dbc on channel 1 of the process-wide
 * DataBasesManager, and each decoding test calls it first. Databases.Frame builds the frames fed
 * to the logger, the counter and the views. The assembly attribute runs tests one at a time
 * because they all share that single instance.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using CANLib;
using CanCommon;
using DBCReader;
using NSDataPresenter;
using Xunit;

// DataBasesManager is one instance per process.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

public static class Databases
{
    /// <summary>
    /// Data/engine.dbc bound to software channel 1, as the databases dialog's OK does.
    /// </summary>
    public static void Load()
    {
        // Channel 2 is registered but gets no database, and the tests use it as a channel where
        // Engine is unknown.
        DataBasesManager.Instance.SetAvailableChannels(new[] { "0", "1", "2" });
        string file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "engine.dbc");
        DataBasesManager.Instance.LoadDatabases(new List<DatabaseGridObj> { new DatabaseGridObj("Engine", file, 1, canProtocol.Undefined) });
    }

    public static CanMessageData Frame(uint id, int channel, double time, params byte[] data)
    {
        // Dlc is always 8, whatever number of bytes is passed, and the given bytes fill CanData
        // from index 0.
        CanMessageData frame = new CanMessageData { CanId_32bit = id, SoftwareChannel = channel, Dlc = 8, Time = time, ArriveTime = Environment.TickCount };
        data.CopyTo(frame.CanData, 0);
        return frame;
    }
}

public class DataTests
{
    [Fact]
    public void DatabaseGivesMessagesAndSignalsOnItsChannel()
    {
        Databases.Load();
        DataBasesManager dbs = DataBasesManager.Instance;

        CCanMessageObject engine = dbs.GetMessageFromMessageList(0x100, 1);
        Assert.Equal("Engine", engine.STRMESSAGE);
        // The comment right after the message block is read.
        Assert.Equal("Engine data", engine.STRCOMMENT);
        Assert.Equal(new[] { "Speed", "Gear", "Temp" }, engine.SIGNALOBJLIST.Select(s => s.SignalName));
        Assert.Equal("Neutral", dbs.GetSignal("Engine", "Engine", 0x100, 1, "Gear").SignalValueDesc[0]);
        // 0x80000201 sets the top bit above id 0x201; the logger test writes this message as
        // Setpoint, with two signals.
        Assert.Equal(2, dbs.GetSignalCount(0x80000201, 1));
        Assert.Equal("Engine", dbs.GetDatabaseName(0x80000201, 1));
        // Not on another channel; the statistics messages are on every channel.
        Assert.Equal("", dbs.GetMessageFromMessageList(0x100, 2).STRMESSAGE);
        Assert.Equal("Loads", dbs.GetMessageFromMessageList(0xFFFFFFFC, 2).STRMESSAGE);
    }

    [Fact]
    public void MessageLoggerWritesOneCsvPerMessage()
    {
        Databases.Load();
        string dir = Path.Combine(Path.GetTempPath(), "dbclog" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(dir);
        DBCMessageLogger.DBCMessageLogger logger = new DBCMessageLogger.DBCMessageLogger { DestinationDirectory = dir, IsActivated = true };

        logger.LogMessage(Databases.Frame(0x100, 1, 0.5, 0xE8, 0x03, 0x01, 0x2A));
        logger.LogMessage(Databases.Frame(0x80000201, 1, 0.75, 0x00, 0x00, 0x20, 0xC1, 0x07));
        logger.LogMessage(Databases.Frame(0x100, 1, 1.5, 0x00, 0x00, 0x02, 0x00));
        // Unknown on this channel: not logged.
        logger.LogMessage(Databases.Frame(0x100, 2, 2.0));
        logger.CloseFiles();

        // Files are named by decimal id, message name and _Nr0, so 0x100 becomes 256 and
        // 0x80000201 becomes 2147484161.
        string[] engine = File.ReadAllLines(Path.Combine(dir, "256Engine_Nr0.csv"));
        Assert.StartsWith("Started ", engine[0]);
        Assert.Equal("[Speed,256,0,km/h, \"Vehicle speed\"]", engine[1]);
        // The first line is the start stamp and the next three describe Engine's three signals.
        // Each data line is time;id;signal index;value;channel, one per signal per frame, so frame
        // 0.5 gives Speed 100, Gear 1 and Temp 2.
        Assert.Equal(new[] { "0.5;256;0;100;1", "0.5;256;1;1;1", "0.5;256;2;2;1", "1.5;256;0;0;1", "1.5;256;1;2;1", "1.5;256;2;-40;1" }, engine.Skip(4));
        string[] setpoint = File.ReadAllLines(Path.Combine(dir, "2147484161Setpoint_Nr0.csv"));
        // Setpoint has two signals, so its data starts after the start line and two description
        // lines.
        Assert.Equal(new[] { "0.75;2147484161;0;-10;1", "0.75;2147484161;1;7;1" }, setpoint.Skip(3));
        Assert.Equal(2, Directory.GetFiles(dir).Length);
        Directory.Delete(dir, true);
    }

    [Fact]
    public void StatisticCounterReportsCountsAndLoad()
    {
        StatisticCounter counter = new StatisticCounter();
        List<CanBusStatisticInfo> reports = new List<CanBusStatisticInfo>();
        AutoResetEvent reported = new AutoResetEvent(false);
        counter.NewStatisticInfo += (sender, info) => { lock (reports) { reports.Add(info); } reported.Set(); };
        // The first report after setting 125 kbit/s shows that reporting has begun before the
        // burst is counted.
        counter.SetBusSpeed(1, 125000, 0);
        Assert.True(reported.WaitOne(3000));

        // A burst in one interval: 100 standard frames of 8 bytes (111 bits each), 20 extended
        // remote frames (67 bits) and 5 error frames on channel 1, at 125 kbit/s.
        for (int i = 0; i < 100; i++)
            counter.CountFrame(Databases.Frame(0x100, 1, 0));
        for (int i = 0; i < 20; i++)
            counter.CountFrame(new CanMessageData { CanId_32bit = 0x80000201, SoftwareChannel = 1, isRemoteFrame = true, Dlc = 8 });
        for (int i = 0; i < 5; i++)
            counter.CountFrame(new CanMessageData { SoftwareChannel = 1, isErrorFrame = true });
        // Reset discards a signal left from an earlier report, so the wait returns only on a
        // report made after the burst.
        reported.Reset();
        Assert.True(reported.WaitOne(3000));

        CanBusStatisticInfo last;
        lock (reports) { last = reports.Last(); }
        Assert.Equal(1, last.SoftwareChannel);
        Assert.Equal(100UL, last.StdTotalFrames);
        Assert.Equal(20UL, last.ExtDataTotalFrames);
        Assert.Equal(5UL, last.ErrorMessagesTotal);
        Assert.Equal(125UL, last.AllTotalFrames);
        Assert.InRange(last.StdDataFramesPerSecond, 80UL, 110UL);
        // (100 * 111 + 20 * 67) / 125000 s of bus time in about one second: about 10 %.
        Assert.InRange(last.BusLoad, 8.0, 11.0);
        // The bits come to 11100 + 1340 = 12440, which is 9.95 % of one second at 125 kbit/s; with
        // no other traffic the peak equals this load.
        Assert.Equal(last.BusLoad, last.PeakLoad);

        counter.Clear();
        // last is the earlier report, so this holds only if Clear resets the very object the
        // counter reported.
        Assert.Equal(0UL, last.AllTotalFrames);
    }

    [Fact]
    public void PresenterEncodesWhatItDecodes()
    {
        // Physical values of an Intel float, a Motorola signed and a 64-bit double signal.
        var cases = new[]
        {
            new { Type = DataTypes.DataType_Float, Start = 8, Length = 32, Order = 1, Text = "-12.5" },
            new { Type = DataTypes.DataType_Signed, Start = 7, Length = 12, Order = 0, Text = "-300" },
            new { Type = DataTypes.DataType_Double, Start = 0, Length = 64, Order = 1, Text = "1234.5625" },
        };
        foreach (var c in cases)
        {
            // With Factor 0.5 and Offset 10, the text comes back unchanged only if encoding undoes
            // exactly the scaling that decoding applies.
            DataPresenterPhysical presenter = new DataPresenterPhysical { DataType = c.Type, Startbit = c.Start, Length = c.Length, ByteOrder = c.Order, Factor = 0.5, Offset = 10 };
            byte[] data = new byte[8];
            Assert.True(presenter.GetCanData(ref data, c.Text, CultureInfo.InvariantCulture));
            Assert.Equal(c.Text, presenter.GetDataPresentated(data, CultureInfo.InvariantCulture));
        }
    }
}
