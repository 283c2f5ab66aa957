/*
 * Shows bus statistics in a list view with one row per software channel, built from the
 * CanBusStatisticInfo objects passed to SendCANBusStatistic. The constructor builds the header
 * columns from two parallel arrays, and GetPrintableData turns the item stored for a row into that
 * row's column texts. Clear Values can be run from the Statistics menu, the context menu or the
 * toolbar. It resets the counter given by SetCounter, when there is one, and then clears the shown
 * values. Most of the other interface members have no effect in this view.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Windows.Forms;
using CanCommon;
using CANLib;
using JALVAVEL.Windows;

namespace GUILib
{
    /// <summary>
    /// The statistics tab: a row per software channel with the bus load, the frame rates and the
    /// totals of the last CanBusStatisticInfo the StatisticCounter reported for it.
    /// </summary>
    public class StatisticView : ViewList.ViewListControl, ICANDataGUIInterface
    {
        public event NewCanMsgDelegate NewCanFrameToSendEvent;
        public event RequireChipStateDelegate RequireChipStateEvent;
        public event CopySignalsDelegate NewCopySignalsEvent;

        private string ControlName = "statistics";
        private MenuItem _statisticMenu;
        private StatisticCounter _statisticCounter;

        /// <summary>
        /// ColumnTexts and ColumnWidths are parallel: entry i of each gives the text and width of
        /// column i. Both must keep the same length and the same order as the strings
        /// GetPrintableData returns.
        /// </summary>
        private static readonly string[] ColumnTexts = { "Channel", "Bus load", "Peak load", "Std data fr/s", "Ext data fr/s", "CAN FD fr/s", "Error fr/s", "Std data frames", "Ext data frames", "Error frames" };
        private static readonly int[] ColumnWidths = { 60, 80, 80, 100, 100, 100, 80, 110, 110, 100 };

        public StatisticView()
        {
            SuspendLayout();
            for (int i = 0; i < ColumnTexts.Length; i++)
            {
                HeaderSection section = new HeaderSection();
                section.Text = ColumnTexts[i];
                section.Width = ColumnWidths[i];
                section.MinWidth = 40;
                // Only the channel column is left-aligned; the numeric columns are right-aligned
                // so their digits line up.
                section.ContentAlign = i == 0 ? HorizontalAlignment.Left : HorizontalAlignment.Right;
                section.SortMark = HeaderSectionSortMarks.None;
                header.Sections.Add(section);
            }
            Name = "StatisticView";
            ResumeLayout(false);

            FixedView = true;
            _lineSpacing = 6;
            font = new System.Drawing.Font("Segoe UI", 10);

            MenuItem clear = new MenuItem("Clear Values", new EventHandler(this.ClearValues));
            _statisticMenu = new MenuItem("&Statistics");
            _statisticMenu.MenuItems.Add(clear);
            ContextMenu = new ContextMenu();
            // The context menu gets a clone of the item because CloneMenu copies its Click
            // handler, so both menus end up calling ClearValues.
            ContextMenu.MenuItems.Add(clear.CloneMenu());
        }

        /// <summary>
        /// A row: the channel, then the loads in percent, the rates and the totals.
        /// </summary>
        protected override string[] GetPrintableData(int dataAt, int numberBase)
        {
            CanBusStatisticInfo info = _viewListBuffer.GetFixedViewListItemAt(dataAt) as CanBusStatisticInfo;
            // A row whose stored item is missing or is not a CanBusStatisticInfo yields null
            // instead of throwing on a cast.
            if (info == null)
            {
                return null;
            }

            // The loads show one decimal in the current culture. For example, a BusLoad of 12.34
            // prints as "12.3 %", or "12,3 %" under a comma-decimal culture. The frame counts use
            // plain ToString.
            CultureInfo culture = CultureInfo.CurrentCulture;
            return new string[]
            {
                info.SoftwareChannel.ToString(),
                info.BusLoad.ToString("0.0", culture) + " %",
                info.PeakLoad.ToString("0.0", culture) + " %",
                info.StdDataFramesPerSecond.ToString(),
                info.ExtDataFramesPerSecond.ToString(),
                info.CanFdFramesPerSecond.ToString(),
                info.ErrorFramesPerSec.ToString(),
                info.StdTotalFrames.ToString(),
                info.ExtDataTotalFrames.ToString(),
                info.ErrorMessagesTotal.ToString()
            };
        }

        private void ClearValues(object sender, EventArgs e)
        {
            // Without a counter set through SetCounter, only the shown rows are cleared.
            if (_statisticCounter != null)
            {
                _statisticCounter.Clear();
            }
            ClearDataValues();
        }

        public void ToolbarClearValues()
        {
            ClearValues(this, EventArgs.Empty);
        }

        #region ICANDataGUIInterface Members

        /// <summary>
        /// The newest statistics of a channel replace its row.
        /// </summary>
        public void SendCANBusStatistic(CanBusStatisticInfo CANBusStatisticInfo)
        {
            AddLine(CANBusStatisticInfo.SoftwareChannel, CANBusStatisticInfo, 1);
        }

        /// <summary>
        /// Single frames are ignored, since this view shows only the statistics.
        /// </summary>
        public void SendCANFrame(CanMessageData canMessage)
        {
        }

        public MenuItem GetContextMenu()
        {
            return _statisticMenu;
        }

        public void SetMenuItemVisible(bool value)
        {
            _statisticMenu.Visible = value;
        }

        /// <summary>
        /// The counter whose values Clear Values resets.
        /// </summary>
        public void SetCounter(StatisticCounter statisticCounter)
        {
            _statisticCounter = statisticCounter;
        }

        public void SetCtrlOnOffBusState(bool isOnBus)
        {
            _bUpdate = isOnBus;
        }

        public void SetNumberBase(int value)
        {
            // Invalidate repaints the rows after the number format changes.
            NumberFormat = value;
            Invalidate();
        }

        public void ClearData()
        {
            ClearDataValues();
        }

        public string GetStatusBarInfo()
        {
            return string.Empty;
        }

        public string getName()
        {
            return ControlName;
        }

        public void SetFDFormatindicator(bool[] setFDf)
        {
        }

        public void SetAvailableChannels(string[] availableChannels)
        {
        }

        public void SetPause(bool isPaused)
        {
        }

        public void SetControlListHandle(ControlListDelegate getControlList)
        {
        }

        public void GetControlConfigurationToSave(ref ConfXMLFileDef.cantrace_config conf)
        {
        }

        public void SetLoadedConfigurationToControl(ref ConfXMLFileDef.cantrace_config conf)
        {
        }

        public bool IsContainingDBCSignalList()
        {
            return false;
        }

        public List<DBCSignal> GetDBCSignalList()
        {
            // Callers get null here, not an empty list, which matches IsContainingDBCSignalList
            // returning false.
            return null;
        }

        public void SetDBCSignalList(List<DBCSignal> signalList)
        {
        }

        public void RefreshControlData()
        {
        }

        public void KillAllSendingThreads()
        {
        }

        #endregion
    }
}
