/*
 * Drives a PlotControl hosted in a shown form the way the graph tab uses it. The constructor loads
 * a DBC from the test output's Data folder into the shared DataBasesManager for channel 1.
 * Project() describes two graph signals of message 256 plus a Single cursor on EngineSpeed. One
 * test feeds decoded frames and checks the signal statistics and the CSV export. Another drives
 * the legend's private menu handlers. The last saves the control's settings, loads them into a
 * second control and saves again.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using CANLib;
using CanCommon;
using ConfXMLFileDef;
using GraphControl;
using Iocomp.Instrumentation.Plotting;
using Xunit;

namespace Graph.Tests
{
    /// <summary>
    /// The graph tab as 017 drives it: a project's graph signals loaded, the bus switched on,
    /// frames decoded into the plot; needs DISPLAY set to an X server.
    /// </summary>
    public class PlotControlTests : IDisposable
    {
        /// <summary>
        /// Signal identifiers take the form channel:database:message:signal, and cursor names add a
        /// ".Single" or ".Multi" suffix to them.
        /// </summary>
        private const string Speed = "1:Engine:EngineData:EngineSpeed";
        private readonly Form _form = new Form { Text = "logs/run1.cantrace", Width = 1000, Height = 600 };
        private readonly PlotControl _plot = new PlotControl { Dock = DockStyle.Fill };

        public PlotControlTests()
        {
            string dbc = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "graph.dbc");
            // Channel "1" is registered before the database that is assigned to channel 1 is
            // loaded.
            DataBasesManager.Instance.SetAvailableChannels(new[] { "1" });
            DataBasesManager.Instance.LoadDatabases(new List<DatabaseGridObj> { new DatabaseGridObj("Engine", dbc, 1, canProtocol.Undefined) });
            _form.Controls.Add(_plot);
            _form.Show();
            // DoEvents processes the window messages queued by Show before any test touches the
            // control.
            Application.DoEvents();
        }

        /// <summary>
        /// Disposing the form also disposes the plot, since the plot is one of its child controls.
        /// </summary>
        public void Dispose() => _form.Dispose();

        private static cantrace_config Project()
        {
            cantrace_config config = new cantrace_config(Path.GetTempPath());
            config._graphTabConfig.LEGENDWIDTH = 300;
            config._graphTabConfig.LEGENDNAMECOLUMNWIDTH = 180;
            config._graphTabConfig.TARGET_MULTIVIEW_SCROLLSIZE = 4;
            foreach (string name in new[] { "EngineSpeed", "CoolantTemp" }) {
                config._graphTabConfig.GraphSignalsInUseList.Add(new ConfiguredSignalXml {
                    SignalName = name, SignalShortName = name, MessageName = "EngineData", DatabaseName = "Engine",
                    DatabaseAssignedChannel = 1, MessageCanIdentifier = 256, SignalColorA = 255, SignalColorR = 200,
                    YAxisMinimumValue = -50, YAxisMaximumValue = 500,
                });
            }
            config._graphTabConfig.GraphDatacursorList.Add(new ConfiguredDatacursorXml {
                DatacursorName = Speed + ".Single", DatacursorViewstate = "Single", DatacursorSingleViewStyle = 4,
                DatacursorSingleViewPosition1 = 0.25, DatacursorSingleViewPosition2 = 0.75, DatacursorVisible = true,
            });
            return config;
        }

        /// <summary>
        /// Each value is halved into a 16-bit raw number stored little-endian in bytes 0 and 1, and
        /// frame i gets Time i+1 s. For example, 350.5 becomes raw 701 (0x02BD), stored as 0xBD
        /// then 0x02. Byte 2 holds 60 in every frame.
        /// </summary>
        private void SendSpeeds(params double[] rpm)
        {
            for (int i = 0; i < rpm.Length; i++) {
                ushort raw = (ushort)(rpm[i] / 0.5);
                _plot.SendCANFrame(new CanMessageData {
                    CanId_32bit = 256, SoftwareChannel = 1, Time = i + 1,
                    CanData = new byte[] { (byte)raw, (byte)(raw >> 8), 60, 0, 0, 0, 0, 0 },
                });
            }
        }

        [Fact]
        public void FramesArePlottedAndTheExportWritesTheShownRangeAsCsv()
        {
            cantrace_config project = Project();
            _plot.SetLoadedConfigurationToControl(ref project);
            _plot.SetCtrlOnOffBusState(true);
            SendSpeeds(100, 350.5, 20, 60);
            Application.DoEvents();

            DBCSignal speed = _plot.GetDBCSignalList().Single(s => s.SignalUniqueIdentifier == Speed);
            // For speeds 100, 350.5, 20, 60 the current value is the last one (60), the minimum is
            // 20 and the maximum is 350.5.
            Assert.Equal(new[] { 60, 20, 350.5 }, new[] { speed.CurrentValue, speed.CurrentMinimumValue, speed.CurrentMaximumValue });
            // CoolantTemp is decoded from the same frames, and its expected maximum is 20.
            Assert.Equal(20, _plot.GetDBCSignalList().Single(s => s.SignalName == "CoolantTemp").CurrentMaximumValue);

            // The export's CSV path: points nearest 1.6 s to 3.4 s of each plotted signal.
            MethodInfo format = typeof(PlotControl).GetMethod("FormatChannelDataToCSV", BindingFlags.Instance | BindingFlags.NonPublic);
            string file = Path.GetTempFileName();
            // The private method returns a new Plot that holds only the chosen range; it is
            // disposed once written.
            using (Plot csv = (Plot)format.Invoke(_plot, new object[] { 1.6, 3.4 })) {
                csv.SaveDataToFile(file);
            }
            string[] lines = File.ReadAllLines(file);
            File.Delete(file);
            string[] header = lines[0].Split(',');
            int column = Array.IndexOf(header, Speed + " X");
            // Four columns mean an X and a Y column for each of the two signals, with the speed's
            // Y right after its X.
            Assert.Equal(new[] { 4, column + 1 }, new[] { header.Length, Array.IndexOf(header, Speed + " Y") });
            // Only the frames at 2 s and 3 s fall between 1.6 and 3.4, so exactly two rows of
            // speed data are expected.
            Assert.Equal(new[] { "2,350.5", "3,20" }, lines.Skip(1).Select(l => string.Join(",", l.Split(',').Skip(column).Take(2))));
        }

        // The legend's menu checks the cursor style of the selected signal: the cursor's own
        // style at first, then the one chosen from the menu.
        [Fact]
        public void LegendMenuChecksTheCursorStyleOfTheSelectedSignal()
        {
            cantrace_config project = Project();
            _plot.SetLoadedConfigurationToControl(ref project);
            // Both local helpers reach private members by their names, so renaming those members
            // in PlotControl breaks this test at run time.
            T Field<T>(string name) => (T)typeof(PlotControl).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(_plot);
            void Call(string name, object sender) => typeof(PlotControl).GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(_plot, new[] { sender, EventArgs.Empty });
            ContextMenu menu = Field<ContextMenu>("ui_legendContextMenuStrip");
            Func<MenuItem[]> checkedStyles = () => {
                // The Popup handler runs before the checks are read, so they reflect the row
                // selected at that moment.
                Call("ui_legendContextMenuStrip_Popup", menu);
                // The cursor styles are read from the submenu at index 1 of the legend menu.
                return menu.MenuItems[1].MenuItems.Cast<MenuItem>().Where(item => item.Checked).ToArray();
            };
            DataGridView legend = Field<DataGridView>("ui_legendGridView");
            legend.ClearSelection();
            // Rows are found by their Tag, which holds the signal's unique identifier.
            legend.Rows.Cast<DataGridViewRow>().Single(row => (string)row.Tag == "1:Engine:EngineData:CoolantTemp").Selected = true;
            Assert.Single(checkedStyles());
            // The click handler is given the Period item as its sender, as a real menu click
            // would.
            Call("ui_menuItemCursorStyleSubitem_Click", Field<MenuItem>("ui_menuItemCursorStylePeriod"));
            Assert.Equal("Period", Assert.Single(checkedStyles()).Text);
        }

        [Fact]
        public void ProjectSettingsComeBackFromASavedProject()
        {
            cantrace_config project = Project();
            _plot.SetLoadedConfigurationToControl(ref project);
            cantrace_config saved = new cantrace_config(Path.GetTempPath());
            // The first control's settings are written into a fresh configuration, which then
            // seeds a second control.
            _plot.GetControlConfigurationToSave(ref saved);

            using (Form form = new Form { Width = 1000, Height = 600 })
            using (PlotControl other = new PlotControl { Dock = DockStyle.Fill }) {
                form.Controls.Add(other);
                form.Show();
                other.SetLoadedConfigurationToControl(ref saved);
                cantrace_config again = new cantrace_config(Path.GetTempPath());
                other.GetControlConfigurationToSave(ref again);

                Assert.Equal(2, again._graphTabConfig.GraphSignalsInUseList.Count);
                ConfiguredSignalXml signal = again._graphTabConfig.GraphSignalsInUseList.Single(s => s.SignalName == "EngineSpeed");
                // SignalFullName comes back as message.signal, and the red colour component is
                // cast to int so it compares with the literal 200.
                Assert.Equal(new object[] { "EngineData.EngineSpeed", 200, -50.0, 500.0 }, new object[] { signal.SignalFullName, (int)signal.SignalColorR, signal.YAxisMinimumValue, signal.YAxisMaximumValue });
                ConfiguredDatacursorXml cursor = again._graphTabConfig.GraphDatacursorList.Single(c => c.DatacursorName == Speed + ".Single");
                Assert.Equal(new object[] { 4, 0.25, 0.75, true }, new object[] { cursor.DatacursorSingleViewStyle, cursor.DatacursorSingleViewPosition1, cursor.DatacursorSingleViewPosition2, cursor.DatacursorVisible });
                // A Multi cursor was never configured in Project(), yet the saved settings are
                // expected to contain one, marked not visible.
                Assert.False(again._graphTabConfig.GraphDatacursorList.Single(c => c.DatacursorName == Speed + ".Multi").DatacursorVisible);
            }
        }
    }
}
