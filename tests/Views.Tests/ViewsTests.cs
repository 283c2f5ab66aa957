/*
 * Opens the databases dialog, the add-signal dialog and the CANopen node scanner on shown forms.
 * It checks that they display the loaded database, their icons and images, and the scanner's
 * nodes. The scanner's grid fills asynchronously, so WaitFor pumps window messages until a
 * condition holds.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Forms;
using CANLib;
using CanCommon;
using CANopenLibrary;
using Microsoft.Win32;
using Xunit;

/// <summary>
/// The views and dialogs, each created with its resources on a form (needs DISPLAY).
/// </summary>
public class ViewsTests
{
    /// <summary>
    /// Polls while pumping the message loop for up to 5 seconds, then asserts once more, so a
    /// condition that never holds fails the test instead of hanging.
    /// </summary>
    private static void WaitFor(Func<bool> condition)
    {
        Stopwatch watch = Stopwatch.StartNew();
        while (!condition() && watch.ElapsedMilliseconds < 5000)
        {
            Application.DoEvents();
        }
        Assert.True(condition());
    }

    [Fact]
    public void DialogsOpenWithTheirResources()
    {
        Databases.Load();
        string[] channels = DataBasesManager.Instance.GetAvailableChannels();
        // The reminder on closing was answered "don't inform me again" before.
        using (RegistryKey key = Registry.CurrentUser.CreateSubKey("SOFTWARE\\CanCommon\\dbcassigninfo"))
        {
            key.SetValue("DontShowAgain", (int)DialogResult.OK);
        }
        using (DataBasesForm form = new DataBasesForm(channels, DataBasesManager.Instance.GetDatabaseGridObjList()))
        {
            form.Show();
            Assert.NotNull(form.Icon);
            Assert.Equal("Engine", form.GetDBCList()[0].DatabaseName);
            form.Hide();
        }

        List<DBCSignal> signals = new List<DBCSignal>();
        using (AddSignalDBCForm form = new AddSignalDBCForm(channels, signals, new Stack<System.Drawing.Color>(), new Random(1), null, false, false, SignalConfigurationView.SourceView.GraphView))
        {
            form.Show();
            TreeView tree = (TreeView)form.Controls["MessagestreeView"];
            // The tree's root names the one loaded database and its channel.
            Assert.Equal("Engine ch: 1", tree.Nodes[0].Text);
            Assert.Equal(3, tree.ImageList.Images.Count);
        }
    }

    [Fact]
    public void NodeScannerListsNodesAndItsMenuResetsThem()
    {
        using (Form host = new Form())
        {
            CANopenNodeScanner scanner = new CANopenNodeScanner { Dock = DockStyle.Fill };
            host.Controls.Add(scanner);
            host.Show();
            DataGridView grid = (DataGridView)scanner.Controls["ui_canOpenNodeScannerGridView"];

            scanner.SetCtrlOnOffBusState(true);
            // In CANopen terms, 0x705 with state byte 0x05 is a heartbeat from node 5 in the
            // Operational state.
            scanner.SendCANFrame(Databases.Frame(0x705, 1, 0, 0x05));
            WaitFor(() => grid.Rows.Count == 1);

            // The main window shows the scanner's menu; its Reset clears the bound grid.
            ToolStripMenuItem menu = ((ICANDataGUIInterface)scanner).GetMainMenuItem();
            Assert.Equal("&CANopenNode Scanner", menu.Text);
            // The first entry is the reset; the grid is checked right after the click, with no
            // wait.
            menu.DropDownItems[0].PerformClick();
            Assert.Equal(0, grid.Rows.Count);

            scanner.SetCtrlOnOffBusState(false);
        }
    }
}
