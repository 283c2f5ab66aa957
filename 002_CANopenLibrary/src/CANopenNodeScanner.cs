/*
 * Tracks CANopen nodes by the frames they send in the range 0x701 to 0x77F, showing one grid row
 * per node with its last reported state, and sends NMT commands to a node from the row's buttons.
 * SendCANFrame may run on any thread; it filters frames and queues them under a lock. Two worker
 * threads, started and stopped by SetCtrlOnOffBusState, poll on timers and hand the real work to
 * the UI thread with BeginInvoke: one drains the queue into the bound list, the other marks rows
 * whose state timeout has passed.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Threading;
using System.Windows.Forms;
using CANLib;
using CanCommon;

namespace CANopenLibrary
{
    public partial class CANopenNodeScanner : UserControl, ICANDataGUIInterface
    {
        /// <summary>
        /// Returned by getName.
        /// </summary>
        String ControlName = "CANopenNodeScanner";
        private MenuItem _CANopenNodeScannerMenu;
        private string[] _availableChannels;
        private Thread _lifeTimeThread;
        private Thread _updateIncommingDataThread;
        private bool _lifeTimeThreadRunning;
        private bool _updateIncommingDataRunning;
        /// <summary>
        /// Shared by the thread calling SendCANFrame and the UI thread; every enqueue and the drain
        /// loop lock on the queue itself.
        /// </summary>
        private Queue<CanMessageData> _incommingCANMessage;
        /// <summary>
        /// Set as the grid's DataSource, so it is only changed on the UI thread.
        /// </summary>
        private BindingList<CANopenNodeScannerGridViewItem> _nodeScannerList;
        /// <summary>
        /// Stays 0 until SetNumberBase is called, and CellFormatting changes Id text only when this
        /// is 16.
        /// </summary>
        private int _numBase;

        #region Initializiation
        /// <summary>
        /// Control constructure
        /// </summary>
        public CANopenNodeScanner()
        {
            InitializeComponent();
            MyInitialize();
        }

        private void MyInitialize ()
        {
            _nodeScannerList = new BindingList<CANopenNodeScannerGridViewItem>();
            _incommingCANMessage = new Queue<CanMessageData>();
            // Only the designer columns are shown, each filled through its DataPropertyName.
            ui_canOpenNodeScannerGridView.AutoGenerateColumns = false;
            ui_canOpenNodeScannerGridView.DataSource = _nodeScannerList;

            //Create menu
            MenuItem ResetMenuItem = new MenuItem("Reset", Reset);
            _CANopenNodeScannerMenu = new MenuItem("&CANopenNode Scanner");
            _CANopenNodeScannerMenu.MenuItems.Add(ResetMenuItem);

            //Create contextMenu
            ContextMenu cmNew = new ContextMenu();
            // Uses a clone because the same item is already a child of the main menu; both entries
            // call Reset.
            cmNew.MenuItems.Add(ResetMenuItem.CloneMenu());
            this.ContextMenu = cmNew;

            // One null entry until SetAvailableChannels replaces the array.
            _availableChannels = new string[1]; //Avoid having unset channel list.
        }

        /// <summary>
        /// Called by both menu entries and by ToolbarReset.
        /// </summary>
        private void Reset(object sender, EventArgs e)
        {
            ClearData();
        }
        #endregion Initialization

        #region Public_Methods

        #region ICAN_Interface
        public event NewCanMsgDelegate NewCanFrameToSendEvent;
        public event CopySignalsDelegate NewCopySignalsEvent;

        public void SendCANFrame(CanMessageData CANMessage)
        {
            // Only standard 11-bit data frames pass on.
            if (CANMessage.isErrorFrame || CANMessage.isRemoteFrame || CANMessage.isExtended)
            {
                return;
            }

            // Bounds give node IDs 1 to 127 on base 0x700, e.g. 0x705 is node 5; 0x700 and 0x780
            // are dropped.
            if (CANMessage.CanId_29bit < 0x701 || CANMessage.CanId_29bit > 0x77F)
            {
                return;
            }

            lock (_incommingCANMessage)
            {
                // Queues a new CanMessageData built from the frame rather than the caller's
                // instance.
                _incommingCANMessage.Enqueue(new CanMessageData(CANMessage));
            }
        }
        #endregion ICAN_Interface
        #endregion Public_Methods

        #region Private_Methods
        private void ProcessIncommingMessages ()
        {
            //Check invoke requirement.
            if (InvokeRequired)
            {
                if (InvokeRequired)
                {
                    BeginInvoke(new MethodInvoker(() => ProcessIncommingMessages()));
                    return;
                } else
                {
                    //Just in case of it something went wrong when invoking. Not the right thread.
                    return;
                }
            }

            // Called from a worker every 2 ms, so the lock is skipped when nothing is waiting.
            if (_incommingCANMessage.Count <= 0)
            {
                return;
            }

            //Pop data queue.
            lock (_incommingCANMessage)
            {
                while (_incommingCANMessage.Count > 0)
                {
                    CanMessageData CANOpenMessage = _incommingCANMessage.Dequeue();
                    // The low byte of the identifier is the node ID (0x705 & 0xFF gives 5) and the
                    // first data byte becomes the state.
                    CANopenNodeScannerGridViewItem newItem = new CANopenNodeScannerGridViewItem(CANOpenMessage.SoftwareChannel, CANOpenMessage.CanId_32bit & (0xFF), CANOpenMessage.CanData[0]);
                    // Milliseconds since system start, compared later against StateTimeOut.
                    newItem.ArriveTime = Environment.TickCount;

                    //Find already existing item.
                    int foundItemIndex = _nodeScannerList.IndexOf(newItem);
                    // Matching uses the item type's equality; a node not yet listed becomes a new
                    // row.
                    if (foundItemIndex == -1)
                    {
                        _nodeScannerList.Add(newItem);
                    }
                    else
                    {
                        //Signal found. Just update the data.
                        _nodeScannerList[foundItemIndex].SoftwareChannel = newItem.SoftwareChannel;
                        _nodeScannerList[foundItemIndex].Id = newItem.Id;
                        _nodeScannerList[foundItemIndex].State = newItem.State;
                        _nodeScannerList[foundItemIndex].IsTimedOut = newItem.IsTimedOut;
                        _nodeScannerList[foundItemIndex].ArriveTime = newItem.ArriveTime;
                    }
                }
            }
        }

        private void UpdateIncommingDataThread()
        {
            //Try catch for normal Thread termination.
            try
            {
                while (_updateIncommingDataRunning)
                {
                    // From this thread InvokeRequired is true, so each pass only posts one call to
                    // the UI thread.
                    Thread.Sleep(2);
                    ProcessIncommingMessages();
                }
            }
            catch (ThreadAbortException) { }
        }

        private void LifeTimeWatchThread()
        {
            //Try catch for normal Thread termination.
            try
            {
                while (_lifeTimeThreadRunning)
                {
                    // Timeouts are therefore detected up to about 100 ms late.
                    Thread.Sleep(100);
                    CheckForExpiredSignals();
                }
            }
            catch (ThreadAbortException) { }
        }

        private void CheckForExpiredSignals()
        {
            // The list is bound to the grid, so it is only read and changed on the UI thread.
            if (InvokeRequired)
            {
                BeginInvoke(new MethodInvoker(() => CheckForExpiredSignals()));
                return;
            }

            for (int i = 0; i < _nodeScannerList.Count; i++)
            {
                CANopenNodeScannerGridViewItem item = _nodeScannerList[i];

                // A StateTimeOut of 0, which the user can edit in the grid, turns checking off for
                // that row.
                if (item.StateTimeOut != 0)
                {
                    //Check if signal is timed out
                    if ((IsSignalValueExpired(item.ArriveTime, item.StateTimeOut)) && (!item.IsTimedOut)) {
                        // IsTimedOut keeps the suffix from being appended again on later passes.
                        item.State += " [Timed out]";
                        item.IsTimedOut = true;
                    }
                }
            }
        }

        private bool IsSignalValueExpired(int ArriveTime, int LifeTime)
        {
            // With ArriveTime 1000 and LifeTime 500, the row expires once TickCount reaches 1501.
            if (ArriveTime + LifeTime < Environment.TickCount)
            {
                return true;
            }
            return false;
        }

        private void ui_canOpenNodeScannerGridView_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            // While a cell is being edited, list changes from incoming frames raise no ListChanged
            // events, so the grid does not refresh under the edit.
            _nodeScannerList.RaiseListChangedEvents = false;
        }

        private void ui_canOpenNodeScannerGridView_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            _nodeScannerList.RaiseListChangedEvents = true;
            // Redraws the State column to show changes made while events were off.
            ui_canOpenNodeScannerGridView.InvalidateColumn(ui_canOpenNodeScannerStateColumn.Index);
        }
        private void ui_canOpenNodeScannerGridView_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            //Early returns if clicked cell is header.
            if (e.RowIndex == -1)
            {
                return;
            }

            // The bound item behind the clicked row.
            CANopenNodeScannerGridViewItem selectedItem = ui_canOpenNodeScannerGridView.Rows[e.RowIndex].DataBoundItem as CANopenNodeScannerGridViewItem;

            if (selectedItem != null)
            {
                CanMessageData newMessage = new CanMessageData();
                newMessage.SoftwareChannel = selectedItem.SoftwareChannel;
                // An NMT command goes to identifier 0 with two bytes: command in byte 0, target
                // node ID in byte 1.
                newMessage.CanId_32bit = 0;
                newMessage.Dlc = 2;
                newMessage.CanData[1] = (byte)(selectedItem.Id);

                if (ui_canOpenNodeScannerGridView.Columns[e.ColumnIndex].Name.Equals(ui_setStoppedColumn.Name))
                {
                    // 0x02 stops the node, 0x80 enters pre-operational, 0x01 starts it and 0x81
                    // resets it.
                    newMessage.CanData[0] = 0x02;
                } else if (ui_canOpenNodeScannerGridView.Columns[e.ColumnIndex].Name.Equals(ui_setPreOpColumn.Name))
                {
                    newMessage.CanData[0] = 0x80;
                } else if (ui_canOpenNodeScannerGridView.Columns[e.ColumnIndex].Name.Equals(ui_setOperationalColumn.Name))
                {
                    newMessage.CanData[0] = 0x01;
                } else if (ui_canOpenNodeScannerGridView.Columns[e.ColumnIndex].Name.Equals(ui_rebootColumn.Name))
                {
                    newMessage.CanData[0] = 0x81;
                }
                else
                {
                    // Only the four button columns send a command.
                    return;
                }

                // Handed to the host through the event; the control does not transmit itself.
                NewCanFrameToSendEvent(newMessage);
            }
        }

        private void ui_canOpenNodeScannerGridView_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // Only the Node-ID column is changed, and only in hex mode.
            if (ui_canOpenNodeScannerGridView.Columns[e.ColumnIndex].Name == ui_canOpenNodeScannerIdColumn.Name)
            {
                //Convert to hex if needed
                if (_numBase == 16)
                {
                    uint num;
                    // A value that does not parse leaves num at 0 and shows "0x0"; 26 becomes
                    // "0x1A".
                    uint.TryParse(Convert.ToString(e.Value), out num);
                    e.Value = "0x" + Convert.ToString((long)num, 16).ToUpper();
                    e.FormattingApplied = true;
                }
            }
        }
        #endregion Private_Methods
    }
}
