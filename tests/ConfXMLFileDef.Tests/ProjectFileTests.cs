/*
 * Checks that a project configuration comes back unchanged after being saved to XML and loaded
 * again, and that malformed project documents are refused. SaveAndOpen builds the document with
 * ProcessSaveElements, writes it to a temporary file, reloads it and feeds its root to
 * ProcessLoadElements on a fresh, cleared cantrace_config. The first test fills nearly every
 * section, compares the whole project with isSameAs, spot-checks single values and then confirms
 * that one edited column width makes isSameAs fail. The theory hands three bad documents straight
 * to ProcessLoadElements and expects an XMLParserException from each.
 */
using System.Drawing;
using System.IO;
using System.Xml;
using ConfigurationXMLParser;
using ConfXMLFileDef;
using Xunit;

public class ProjectFileTests
{
    private static cantrace_config SaveAndOpen(cantrace_config config)
    {
        // As the program does: build the document, save it, load it into a cleared project.
        string path = Path.GetTempFileName();
        XmlDocument doc;
        // The document comes back through the out parameter and is written by the Save call below;
        // the load then reads from that same temporary path.
        config.ProcessSaveElements(path, out doc);
        doc.Save(path);
        XmlDocument loaded = new XmlDocument();
        loaded.Load(path);
        // The loaded XmlDocument already holds the content in memory, so the temporary file can be
        // removed before parsing.
        File.Delete(path);
        cantrace_config opened = new cantrace_config(Path.GetTempPath());
        opened.clearData();
        opened.ProcessLoadElements(loaded.DocumentElement);
        return opened;
    }

    [Fact]
    public void SavedProjectReadsBackEqual()
    {
        cantrace_config config = new cantrace_config(Path.GetTempPath());
        config._xmlInformation.CANTRACEPCVERSION = "1.0.0.0";
        config._xmlInformation.CONFIGFILEVERSION = "5";
        // The chained assignment gives LOGGINGFILEPATH and UserSelectedFileName the same string;
        // only UserSelectedFileName is checked after the reload.
        config.log.LOGGINGFILEPATH = config.log.UserSelectedFileName = "logs\\trace.blf";
        config.log.OverwriteFile = true;
        config._hardwareInterfases.SOFTWARECHANNELCOUNT = 2;
        // SAMPLINGPOINT is text, so the comma form "87,5" has to survive unchanged, with no number
        // parsing involved.
        config._hardwareInterfases.activeCanInterfaseList.Add(new active_can_interface { VENDORNAME = "Peak", CANBUSSPEED = 500000, SAMPLINGPOINT = "87,5", CHANNELACTIVE = true });
        // The second interface carries a negative PLAYBACKCHANNEL, so list order and signed values
        // both go through the round trip.
        config._hardwareInterfases.activeCanInterfaseList.Add(new active_can_interface { VENDORNAME = "Play log file", LOGFILENAME = "a.asc", LOOPPLAYBACK = true, PLAYBACKCHANNEL = -1 });
        config._cantraceDatabase.associateDatabaseList.Add(new associate_database { DatabaseFilePath = "a.dbc", NAME = "A", ASSIGNEDCHANNEL = 0 });
        config._cantraceDatabase.associateDatabaseList.Add(new associate_database { DatabaseFilePath = "b.dbc", NAME = "B", ASSIGNEDCHANNEL = 1 });
        config._cantraceDatabase.signalsInUseList.Add(new ConfiguredSignalXml { SignalName = "Speed", DatabaseName = "A", MessageCanIdentifier = 0x123, DataValidityTime = 250 });
        // 0x18FEF100 needs more than 11 bits, which is why Extended is set alongside it.
        can_send_frame frame = new can_send_frame { Id_32bit = 0x18FEF100, DLC = 8, Extended = true, Intervall = 100, Comment = "engine", TXRX = "Tx", Channel = 1 };
        // Only the last data byte is set, and the assertion on DATA_7 reads it back at the same
        // index.
        frame._data.DATA_7 = 0xFF;
        config._sendtabframe.cansendframeList.Add(frame);
        config._sendtabframe._headerColumnList.Add("Id", new HeaderColumn("Id", 0, 80));
        config._traceTabConfig.J1939Interpretation = true;
        config._traceTabConfig._headerColumnList.Add("Time", new HeaderColumn("Time", 0, 120));
        config._graphTabConfig.LEGENDWIDTH = 300;
        config._graphTabConfig.GraphSignalsInUseList.Add(new ConfiguredSignalXml { SignalName = "Rpm", DatabaseName = "B", SignalColorR = 200, YAxisMaximumValue = 8000 });
        config._graphTabConfig.GraphDatacursorList.Add(new ConfiguredDatacursorXml { DatacursorName = "Rpm.Single", DatacursorViewstate = "Single", DatacursorSingleViewPosition1 = 0.25 });
        config._graphTabConfig.GraphDatacursorList.Add(new ConfiguredDatacursorXml { DatacursorName = "Rpm.Multi", DatacursorViewstate = "Multi", DatacursorVisible = false });
        config._tabGrid.MODE = 1;
        config._tabGrid.SPLITX = 640;
        config._tabGrid.SECTIONS["ui_graphTab"] = 1;
        config._floatingWindows.WINDOWS.Add(new floating_window("ui_dataTab", new Rectangle(10, 20, 400, 300), false, true));
        // The embedded newline has to survive XML text escaping; the assertion on Script compares
        // the exact string.
        config._scriptingTabConfig.Script = "a = 1\nprint(a)";
        config._DBCLogger.ISACTIVATED = true;
        config._generalSettings.PAUSEBUFFERSIZE = 1000;

        cantrace_config opened = SaveAndOpen(config);

        // isSameAs compares the whole project; the assertions after it read values by list index
        // and dictionary key, so they also confirm element order and keys.
        Assert.True(opened.isSameAs(config));
        Assert.Equal("5", opened._xmlInformation.CONFIGFILEVERSION);
        Assert.Equal("logs\\trace.blf", opened.log.UserSelectedFileName);
        Assert.Equal("a.asc", opened._hardwareInterfases.activeCanInterfaseList[1].LOGFILENAME);
        Assert.Equal("b.dbc", opened._cantraceDatabase.associateDatabaseList[1].DatabaseFilePath);
        Assert.Equal(250, opened._cantraceDatabase.signalsInUseList[0].DataValidityTime);
        Assert.Equal(0xFF, opened._sendtabframe.cansendframeList[0]._data.DATA_7);
        Assert.Equal(80, opened._sendtabframe._headerColumnList["Id"].COLUMNWIDTH);
        Assert.Equal(0.25, opened._graphTabConfig.GraphDatacursorList[0].DatacursorSingleViewPosition1);
        Assert.Equal(new Rectangle(10, 20, 400, 300), opened._floatingWindows.WINDOWS[0].BOUNDS);
        Assert.Equal(1, opened._tabGrid.SECTIONS["ui_graphTab"]);
        Assert.Equal("a = 1\nprint(a)", opened._scriptingTabConfig.Script);

        // A changed column width makes the project differ from the saved one.
        opened._traceTabConfig._headerColumnList["Time"].COLUMNWIDTH = 121;
        Assert.False(opened.isSameAs(config));
    }

    /// <summary>
    /// The first case uses a root element other than cantrace_config, the second leaves out
    /// CANTRACEPCVERSION, and the third puts non-numeric text in PAUSEBUFFERSIZE.
    /// </summary>
    [Theory]
    [InlineData("<project><xmlInformation><CANTRACEPCVERSION>1</CANTRACEPCVERSION><CONFIGFILEVERSION>5</CONFIGFILEVERSION></xmlInformation></project>")]
    [InlineData("<cantrace_config><xmlInformation><CONFIGFILEVERSION>5</CONFIGFILEVERSION></xmlInformation></cantrace_config>")]
    [InlineData("<cantrace_config><xmlInformation><CANTRACEPCVERSION>1</CANTRACEPCVERSION><CONFIGFILEVERSION>5</CONFIGFILEVERSION></xmlInformation><generalSettings><PAUSEBUFFERSIZE>many</PAUSEBUFFERSIZE></generalSettings></cantrace_config>")]
    public void BadProjectFileIsRefused(string xml)
    {
        XmlDocument doc = new XmlDocument();
        doc.LoadXml(xml);
        // No clearData call here; the freshly constructed project is enough for
        // ProcessLoadElements to reject the input.
        cantrace_config config = new cantrace_config(Path.GetTempPath());
        Assert.Throws<XMLParserException>(() => config.ProcessLoadElements(doc.DocumentElement));
    }
}
