/*
 * Lets the user pick CAN signals, or a single message, from the loaded databases and adds them to
 * lists owned by the caller. The constructor keeps references to the caller's lists, color stack
 * and random generator, then FillTreeView builds one tree branch per database. Selecting a tree
 * node fills the list view with signals. Add, Add & close and double-click all run
 * AddSignalbutton_Click, which maps the selected rows back to tree signals, rejects duplicates,
 * enforces the count limit, sets color and Y-axis range, appends new DBCSignal objects and then
 * calls UpdateParentUi. Associating databases reloads DataBasesManager, rebuilds the tree and
 * blocks one close of the form.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using DBCReader;
using NSDataPresenter;
using log4net;
using System.Diagnostics;
using System.Reflection;

namespace CanCommon
{
    public partial class AddSignalDBCForm : Form
    {
        /// <summary>
        /// One logger for the class, named after its type; the nested comparer also writes to it.
        /// </summary>
        private static ILog log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);

        /// <summary>
        /// Called after a non-empty signal selection has been processed so the caller can refresh;
        /// the message-only branch never calls it.
        /// </summary>
        public UpdateUiDelegate UpdateParentUi;
        /// <summary>
        /// One-shot guard read by FormClosing: while false, the next close is cancelled and the
        /// guard is reset to true.
        /// </summary>
        private bool _canClose;
        /// <summary>
        /// The caller's own list, or a new one when null was passed, so signals appended here are
        /// visible to the caller without any return value.
        /// </summary>
        private List<DBCSignal> _SignalList = null;
        private Button btnAssDB;
        /// <summary>
        /// Passed on to DataBasesForm when databases are associated.
        /// </summary>
        string[] _availbleChn;
        private bool m_assDBClicked = false;
        /// <summary>
        /// When true, the dialog picks one message into _messageList instead of adding signals.
        /// </summary>
        private bool _selectOnlyMessage = false;
        /// <summary>
        /// When false, databases whose name contains "Internal" are left out of the tree.
        /// </summary>
        private bool _showInternal = false;
        /// <summary>
        /// Last message node selected in the tree; the message-only branch returns early while it
        /// is null.
        /// </summary>
        private MessageNode _selectedMessageNode = null;
        /// <summary>
        /// Set only in message-only mode; after a pick it holds exactly one message.
        /// </summary>
        private List<DBCMessage> _messageList = null;
        /// <summary>
        /// The same Stack object as the caller's, so colors popped here stay removed for the
        /// caller.
        /// </summary>
        private Stack<Color> _signalColorStack;
        private Random _random;
        /// <summary>
        /// Decides whether added signals get a color and whether the warning label is shown.
        /// </summary>
        private SignalConfigurationView.SourceView _currentSourceView;

        /// <summary>
        /// Creates a new instance of the AddSignalDBCvForm.
        /// </summary>
        /// <param name="availableChannels">
        /// Available channels from where Databases can be associated.</param>
        public AddSignalDBCForm(string[] availableChannels,
            List<DBCSignal> SignalList,
            Stack<System.Drawing.Color> SignalColorStack,
            Random random,
            List<DBCMessage> MessageList,
            bool onlyMessage,
            bool showInternal, SignalConfigurationView.SourceView currentSourceView)
        {
            log.Debug("Initializing");

            InitializeComponent();
            // Six visible columns, but every row carries a seventh value, the software channel,
            // with no column; the click handler reads it back through SubItems[6] when matching
            // rows.
            SignallistView.Columns.Add("Signal name", 200, HorizontalAlignment.Left);
            SignallistView.Columns.Add("Message name", 90, HorizontalAlignment.Left);
            SignallistView.Columns.Add("Source node", 77, HorizontalAlignment.Left);
            SignallistView.Columns.Add("Start bit", 53, HorizontalAlignment.Left);
            SignallistView.Columns.Add("Comment", 150, HorizontalAlignment.Left);
            SignallistView.Columns.Add("Identifier", 80, HorizontalAlignment.Left);

            _selectOnlyMessage = onlyMessage;
            _showInternal = showInternal;
            // Only Add & close remains visible in this mode, and it runs the same click handler; a
            // null list is replaced so Clear and Add work on it later.
            if (_selectOnlyMessage)
            {
                if (MessageList == null)
                {
                    MessageList = new List<DBCMessage>();
                }
                _messageList = MessageList;
                AddSignalbutton.Hide();
            }

            _availbleChn = availableChannels;

            // A null list is replaced because the click handler reads Count and calls Add on it.
            if (SignalList == null)
            {
                SignalList = new List<DBCSignal>();
            }
            _SignalList = SignalList;
            _signalColorStack = SignalColorStack;
            _random = random;
            _currentSourceView = currentSourceView;

            FillTreeView();
            _canClose = true;

            SettingWarningLabelVisibility();
        }

        /// <summary>
        /// Each database becomes a root "name ch: channel" with two children: "Signals", a
        /// SignalNode holding every signal of every message, and "Messages", one MessageNode per
        /// message with its own signals; one DBCSignal object is placed in both lists. Nodes are
        /// appended to what is already there and the tree is cleared only when no database is
        /// loaded, so a refill needs a prior clear, as btnAssDB_Click does.
        /// </summary>
        private void FillTreeView()
        {
            if (DataBasesManager.Instance.DataBaseListGetCount() == 0)
            {
                MessagestreeView.Nodes.Clear();
            }

            for (int j = 0; j < DataBasesManager.Instance.DataBaseListGetCount(); j++)
            {
                Database db = DataBasesManager.Instance.DataBaseGetItem(j);
                if (db != null)
                {
                    if (!db.DatabaseName.Contains("Internal") || _showInternal)
                    {
                        TreeNode dataBaseNode = MessagestreeView.Nodes.Add(db.DatabaseName + " ch: " + db.SoftwareChannel.ToString());
                        dataBaseNode.Expand();

                        SignalNode signalNode = new SignalNode("Signals");
                        signalNode.ImageIndex = 2;
                        signalNode.SelectedImageIndex = 2;

                        TreeNode messageNodes = new TreeNode("Messages");
                        messageNodes.ImageIndex = 1;
                        messageNodes.SelectedImageIndex = 1;

                        IDictionaryEnumerator Messages = DataBasesManager.Instance.GetHashtable(db.DatabaseName).GetEnumerator();
                        while (Messages.MoveNext())
                        {
                            // A KeyNotFoundException is logged and skips only that message or
                            // signal; the rest of the database still loads.
                            try
                            {
                                CCanMessageObject messageObject = (CCanMessageObject)Messages.Value;

                                MessageNode messageNode = new MessageNode(messageObject.STRMESSAGE, db.DatabaseName, messageObject.ICANID_32bit, messageObject.IsExtendedId, db.SoftwareChannel);
                                messageNode.ImageIndex = 1;
                                messageNode.SelectedImageIndex = 1;

                                for (int k = 0; k < messageObject.getSignalCount(); k++)
                                {
                                    try
                                    {
                                        CSignalObject signal = messageObject.getSignalObjectIndexAt(k);
                                        DBCSignal mysignal = new DBCSignal(db.DatabaseName, db.SoftwareChannel, messageObject, signal);
                                        messageNode.SignalList.Add(mysignal);
                                        signalNode.SignalList.Add(mysignal);
                                    }
                                    catch (KeyNotFoundException ex)
                                    {
                                        log.Error("Fill tree view", ex);
                                    }
                                }
                                messageNodes.Nodes.Add(messageNode);
                            }
                            catch (KeyNotFoundException ex)
                            {
                                log.Error("Fill tree view", ex);
                            }
                        }
                        // The click handler finds this node by its text "Signals", not by its
                        // position.
                        dataBaseNode.Nodes.Add(signalNode);

                        // Only the message nodes are sorted; the Signals list keeps the hashtable
                        // enumeration order.
                        messageNodes = SortNode(messageNodes);

                        dataBaseNode.Nodes.Add(messageNodes);
                    }
                }
            }
        }

        /// <summary>
        /// TreeNodeCollection cannot sort itself, so the children are copied to an ArrayList,
        /// sorted, and added back to the same node, which is returned.
        /// </summary>
        private TreeNode SortNode(TreeNode myMessagesNodes)
        {
            ArrayList treeNodeSorter = new ArrayList(myMessagesNodes.Nodes.Count);
            foreach (TreeNode nodes in myMessagesNodes.Nodes)
            {
                treeNodeSorter.Add(nodes);
            }
            treeNodeSorter.Sort(new myReverserClass());
            myMessagesNodes.Nodes.Clear();
            foreach (TreeNode nodes in treeNodeSorter)
            {
                myMessagesNodes.Nodes.Add(nodes);
            }
            return myMessagesNodes;
        }

        /// <summary>
        /// Compares node texts one character at a time by UTF-16 code value and stops at the end of
        /// the shorter text. A text that is a prefix of the other therefore counts as equal: for
        /// "AB" and "ABC", cnt reaches 2, the shorter length, with result still 0. An empty text
        /// throws on its first index, which is logged and also gives 0.
        /// </summary>
        public class myReverserClass : IComparer
        {
            int IComparer.Compare(Object x, Object y)
            {
                TreeNode tx = x as TreeNode;
                TreeNode ty = y as TreeNode;
                int cnt = 0;
                int longer = 0;
                int result = 0;
                try
                {
                    do
                    {
                        if (tx.Text[cnt] > ty.Text[cnt])
                        {
                            result = 1;
                        }
                        else if (tx.Text[cnt] < ty.Text[cnt])
                        {
                            result = -1;
                        }
                        else
                        {
                            // longer ends up as the length of the shorter text, or the common
                            // length, and bounds the loop.
                            if (tx.Text.Length < ty.Text.Length)
                            {
                                longer = tx.Text.Length;
                            }
                            else if (ty.Text.Length < tx.Text.Length)
                            {
                                longer = ty.Text.Length;
                            }
                            else
                            {
                                longer = (tx.Text.Length);
                            }
                            cnt = cnt + 1;
                        }

                    } while ((result == 0) && (cnt < longer));
                }
                catch (IndexOutOfRangeException e)
                {
                    log.Error("Compare", e);
                    result = 0;
                }

                return result;
            }

        }

        /// <summary>
        /// A Signals node lists every signal of its database, and a message node lists its own
        /// signals and is remembered for the message-only add. Other nodes, such as a database root
        /// or "Messages", leave the list unchanged. The identifier is shown in hex, so 291 becomes
        /// "0x123".
        /// </summary>
        private void MessagestreeView_AfterSelect(object sender, TreeViewEventArgs e)
        {

            if (e.Node is SignalNode)
            {
                SignallistView.BeginUpdate();
                SignallistView.Items.Clear();
                foreach (DBCSignal signal in ((SignalNode)e.Node).SignalList)
                {
                    string[] row = { signal.SignalName, signal.MessageName, signal.SourceNode, (signal).iStartBit.ToString(), signal.strSignalComment, "0x" + ((signal).MessageCanIdentifier).ToString("X"), (signal).SoftwareChannel.ToString() };
                    ListViewItem item = new ListViewItem(row);
                    SignallistView.Items.Add(item);
                }

                SignallistView.EndUpdate();
            }
            if (e.Node is MessageNode)
            {
                SignallistView.BeginUpdate();
                SignallistView.Items.Clear();
                MessageNode messageNode = (MessageNode)e.Node;
                foreach (DBCSignal signal in messageNode.SignalList)
                {
                    string[] row = { signal.SignalName, signal.MessageName, signal.SourceNode, (signal).iStartBit.ToString(), signal.strSignalComment, "0x" + ((signal).MessageCanIdentifier).ToString("X"), (signal).SoftwareChannel.ToString() };
                    ListViewItem item = new ListViewItem(row);
                    SignallistView.Items.Add(item);
                }

                SignallistView.EndUpdate();
                _selectedMessageNode = messageNode;
            }
            // ListView sorting uses the item text, which is the first column, the signal name.
            SignallistView.Sorting = SortOrder.Ascending;
            SignallistView.Sort();
        }

        private void AddSignalbutton_Click(object sender, EventArgs e)
        {
            if (_selectOnlyMessage)
            {
                if (_selectedMessageNode == null)
                {
                    return;
                }
                // The message is looked up again in DataBasesManager by 32-bit CAN id and channel,
                // and the list is cleared first so it holds only this message.
                DBCMessage _tempMsg = new DBCMessage(DataBasesManager.Instance.GetMessageFromMessageList(_selectedMessageNode.CanId_32bit, _selectedMessageNode.SoftwareChannel));
                _tempMsg.SoftwareChannel = _selectedMessageNode.SoftwareChannel;
                _messageList.Clear();
                _messageList.Add(_tempMsg);
            }
            else
            {
                if (SignallistView.SelectedItems.Count > 0)
                {
                    bool max_signal_count_reached = false;
                    bool duplicateSignals = false;
                    int singleSignalCount = 0;
                    int oldSignalListCount = _SignalList.Count;
                    // singleSignalCount counts the rows handled in this click; once it reaches the
                    // limit, newly added signals get the single-graph Y-axis disabled.
                    int max_y_axis_single_view = SignalConfigurationView.NUMBER_OF_Y_AXIS_IN_SINGLE_VIEW;

                    foreach (ListViewItem item in SignallistView.SelectedItems)
                    {
                        if (_SignalList.Count >= SignalConfigurationView.MAX_SIGNAL_COUNT)
                        {
                            max_signal_count_reached = true;
                            break;
                        }

                        //reset signalcount if max is reached in one step
                        if (SignallistView.SelectedItems.Count + oldSignalListCount > max_y_axis_single_view && (oldSignalListCount + singleSignalCount) >= max_y_axis_single_view)
                        {
                            singleSignalCount = max_y_axis_single_view;
                        }

                        //reset singlesignalcount if max is already reached in last step
                        if (oldSignalListCount >= max_y_axis_single_view)
                        {
                            singleSignalCount = max_y_axis_single_view;
                        }

                        // Rows hold only text, so each row is matched back to a DBCSignal by
                        // scanning every database's Signals node for the same signal name, message
                        // name and channel text.
                        foreach (TreeNode rootnode in MessagestreeView.Nodes)
                        {
                            foreach (TreeNode secondnode in rootnode.Nodes)
                            {
                                if (secondnode.Text == "Signals")
                                {
                                    foreach (DBCSignal signal in ((SignalNode)secondnode).SignalList)
                                    {
                                        if (signal.MessageName == item.SubItems[1].Text &&
                                            signal.SignalName == item.SubItems[0].Text)
                                        {
                                            if (signal.SoftwareChannel.ToString() == item.SubItems[6].Text)
                                            {

                                                // A duplicate has the same SignalUniqueIdentifier as
                                                // a signal already in the caller's list; the break
                                                // ends only the scan of the current Signals node,
                                                // and the flag leads to a message box afterwards.
                                                bool signalIsDuplicate = false;
                                                foreach (var containedSignal in _SignalList)
                                                {
                                                    if (signal.SignalUniqueIdentifier == containedSignal.SignalUniqueIdentifier)
                                                    {
                                                        signalIsDuplicate = true;
                                                        break;
                                                    }
                                                }

                                                if (signalIsDuplicate)
                                                {
                                                    duplicateSignals = true;
                                                    break;
                                                }

                                                // Y-axis flag, color and range are set on the tree's
                                                // own signal object before a new DBCSignal is
                                                // constructed from it.
                                                if (singleSignalCount >= max_y_axis_single_view)
                                                {
                                                    signal.YAxisEnabledSingleGraphView = false;
                                                }

                                                if (_currentSourceView == SignalConfigurationView.SourceView.GraphView)
                                                {
                                                    AddColorToSignal(signal);
                                                }

                                                CorrectingMinMax(signal);

                                                _SignalList.Add(new DBCSignal(signal));
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        // Incremented once per selected row, whether that row was added, was a
                        // duplicate or matched nothing.
                        ++singleSignalCount;
                    }

                    // The count-limit message takes precedence over the duplicate message.
                    // UpdateParentUi runs in both cases, because rows before the stop may already
                    // have been added.
                    if (max_signal_count_reached)
                    {
                        MessageBox.Show(string.Format("Maximum count [{0}] of signals reached", SignalConfigurationView.MAX_SIGNAL_COUNT), "Error in adding signals", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }
                    else if (duplicateSignals)
                    {
                        if (SignallistView.SelectedItems.Count == 1)
                        {
                            MessageBox.Show("Selected signal is already added", "Error in adding signals", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                        else
                        {
                            MessageBox.Show("Selected duplicate signals were not added", "Error in adding signals", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                    UpdateParentUi();
                }
            }
        }

        /// <summary>
        /// Takes a color from the caller's stack first. When the stack is empty, each channel is
        /// random in 0..129, because the upper bound of Random.Next is exclusive.
        /// </summary>
        private void AddColorToSignal(DBCSignal signal)
        {
            if (_signalColorStack.Count > 0)
            {
                signal.SignalColor = _signalColorStack.Pop();
            }
            else
            {
                signal.SignalColor = Color.FromArgb(_random.Next(0, 130), _random.Next(0, 130), _random.Next(0, 130));
            }
        }

        /// <summary>
        /// A double-click behaves exactly like the Add button.
        /// </summary>
        private void SignallistView_DoubleClick(object sender, EventArgs e)
        {
            AddSignalbutton_Click(sender, e);
        }

        private void helpbutton_Click(object sender, EventArgs e)
        {
            Help.ShowHelp(this, @"Documentation\CanTraceHelp.chm", HelpNavigator.Topic, "Add_Signal.htm");
        }

        /// <summary>
        /// On OK, the chosen databases are loaded into DataBasesManager and the tree is cleared and
        /// rebuilt from them.
        /// </summary>
        private void btnAssDB_Click(object sender, EventArgs e)
        {
            DataBasesForm assDB = new DataBasesForm(_availbleChn, DataBasesManager.Instance.GetDatabaseGridObjList());
            if (assDB.ShowDialog() == DialogResult.OK)
            {
                DataBasesManager.Instance.LoadDatabases(assDB.GetDBCList());
                if (MessagestreeView.Nodes.Count > 0)
                {
                    MessagestreeView.Nodes.Clear();
                }
                FillTreeView();
                ASSDBCLICKED = true;
            }
            // The button has DialogResult.OK, which would close this dialog; clearing the guard
            // makes FormClosing cancel that close, whether or not the database dialog was
            // confirmed.
            _canClose = false;
        }

        /// <summary>
        /// Lets the caller see that databases were re-associated during this dialog; once set,
        /// nothing here resets it.
        /// </summary>
        public bool ASSDBCLICKED
        {
            get { return m_assDBClicked; }
            set { m_assDBClicked = value; }
        }

        /// <summary>
        /// At most one close is cancelled; re-arming lets the next close go through.
        /// </summary>
        private void AddSignalDBCForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (!_canClose)
            {
                e.Cancel = true;
            }
            _canClose = true;
        }

        /// <summary>
        /// Empties the message list when one is held, along with both views; ListView.Clear removes
        /// the columns as well as the items.
        /// </summary>
        internal void Clear()
        {
            if (_messageList != null)
            {
                _messageList.Clear();
            }
            SignallistView.Clear();
            MessagestreeView.Nodes.Clear();
        }

        /// <summary>
        /// KeyPreview is set, so F1 reaches the form even when a child control has focus.
        /// </summary>
        private void AddSignalDBCForm_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F1)
            {
                Help.ShowHelp(this, @"Documentation\CanTraceHelp.chm", HelpNavigator.Topic, "Add_Signal.htm");
            }
        }

        /// <summary>
        /// Signals whose DBC minimum is below their maximum keep their Y-axis values. Otherwise the
        /// range is derived from the raw bit width: offset up to 2^length * factor + offset. For
        /// length 8, factor 0.5 and offset -10 this gives -10 to 118. Equal minimum and maximum,
        /// such as both 0, also take this path.
        /// </summary>
        private void CorrectingMinMax(DBCSignal selectedSignal)
        {
            try
            {
                if (selectedSignal.dMinimum < selectedSignal.dMaximum)
                {
                    return;
                }

                double max = SignalConfigurationView.MIN_MAX_BORDER_VALUE;

                long intervallCount = (long)Math.Pow(2, selectedSignal.iLength);

                double dYAxisMin = selectedSignal.dOffset;
                double dYAxisMax = (intervallCount * selectedSignal.dFactor) + selectedSignal.dOffset;

                // The bounds are clamped to plus or minus MIN_MAX_BORDER_VALUE: an out-of-range
                // maximum becomes +border, and an out-of-range minimum becomes -border.
                if (dYAxisMax > max || dYAxisMax < -max)
                {
                    dYAxisMax = max;
                }

                if (dYAxisMin < -max || dYAxisMin > max)
                {
                    dYAxisMin = -max;
                }

                selectedSignal.YAxisMinimumValue = dYAxisMin;
                selectedSignal.YAxisMaximumValue = dYAxisMax;
            }
            catch (Exception)
            {
                // Any exception in the calculation falls back to a fixed range of 0 to 100.
                selectedSignal.YAxisMinimumValue = 00;
                selectedSignal.YAxisMaximumValue = 100;
            }
        }

        private void SettingWarningLabelVisibility()
        {
            // The label's note about Y-axes applies to the single graph view, so it is shown only
            // when the dialog was opened from GraphView.
            if (_currentSourceView == SignalConfigurationView.SourceView.GraphView)
            {
                WarningLabel.Visible = true;
            }
            else 
            {
                WarningLabel.Visible = false;
            }
        }
    }
}
