/*
 * Lets the user build a list of DBC signals and edit each signal's settings, in one of two modes
 * chosen by the control name given to SetSignals ("data" or "graph", compared case-insensitively).
 * SetSignals must be called before the form is shown: OnShown reads the mode to pick which
 * settings panel is visible, then reruns SetUpControl so the list view and the add-signal dialog
 * use the supplied list. On each selection change, GUIToData writes the controls back into the
 * previously edited signal before DataToGUI loads the new one, with _EditingSignal as the shared
 * link between them. The list passed in is edited in place, and GetSignalList hands back that same
 * instance.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using CANLib;
using System.Collections.Generic;

namespace CanCommon
{
    /// <summary>
    /// Modal dialog whose OK and Cancel buttons set DialogResult through the designer; OK also
    /// saves the current edits before closing.
    /// </summary>
    public class DataSignalConfForm : Form
    {
        #region members

        /// <summary>
        /// Raised by CopySettings_Click with an empty list for the handler to fill; the form then
        /// adds each returned signal it does not already hold.
        /// </summary>
        public event CopySignalsDataDelegate CopySignalsEvent;

        /// <summary>
        /// Signal whose settings the controls currently show; GUIToData writes into it. It stays
        /// set after the selection is cleared.
        /// </summary>
        DBCSignal _EditingSignal;
        /// <summary>
        /// Cached graph setting pushed into the numeric box by SetUpControl; 500000 is within the
        /// box's maximum of 10000000.
        /// </summary>
        private int _ringBufferSize = 500000;
        private bool _yAxisVisible = true;

        /// <summary>
        /// Replaced by the caller's list in SetSignals and by a new empty list in Clear, so
        /// deleting here removes items from whichever list is current.
        /// </summary>
        private List<DBCSignal> _SignalList = new List<DBCSignal>();
        /// <summary>
        /// Mode string; a value other than "data" or "graph" runs neither mode branch in DataToGUI,
        /// OnShown or the help button.
        /// </summary>
        private string _openedFrom   = string.Empty;
        /// <summary>
        /// Passed to the add-signal dialog each time SetUpControl builds it.
        /// </summary>
        private string[] _availableChannels;
        private bool _dataCursorEnabled  = false;
        #endregion members

        #region winform
        private GroupBox SignalsgroupBox;
        private ListView SignalslistView;
        private Button AddSignalButton;
        private Button DeleteSignalsbutton;
        private ColumnHeader SignalNameHeader;
        private ColumnHeader MessageHeader;
        private ColumnHeader DatabaseHeader;
        private Button Okbutton;
        private Button CancelbuttonData;
        private Container components = null;
        private Button DeleteAllSign;
        private Button helpbutton;
        private ColorDialog colorGraphDialog;
        /// <summary>
        /// Rebuilt by every SetUpControl call, so it always receives the current channel array and
        /// signal list reference.
        /// </summary>
        private AddSignalDBCForm SignalDialog;
        private Label MessageNamelabel;
        private Label SignalIDLabel;
        private Label SignalNamelabel;
        private Label ShortNamelabel;
        private TextBox ui_txtShortName;
        private Label SignalIDView;
        private Label SignalNameView;
        private Label MessageNameView;
        private Label DisplayTypelabel;
        private ComboBox ui_cmbDisplayType;
        private GroupBox SignalSettingsgroupBox;
        private Button CopySettings;
        private DataSignalSettingsCtrl dataSignalSettingsCtrl1;
        private TextBox ui_txtSignalColor;
        private Button btnColor;
        private ColumnHeader TxNodeHeader;
        private Label label1;
        private Label ui_softwareChannel;
        private GroupBox ui_sgnGraphBox;
        private Label ui_lblBufferSize;
        private CheckBox ui_ckBoxDataCursor;
        private Label ui_lblDataCursor;
        private NumericUpDown ui_txtBufferSize;
        private Label ui_lblyAxisVisible;
        private CheckBox ui_chkBoxYaxisVisible;

        /// <summary>
        /// SetUpControl runs here before SetSignals can be called, so this first dialog gets null
        /// channels and the initial empty list; OnShown builds it again with real data.
        /// </summary>
        public DataSignalConfForm()
        {
            InitializeComponent();
            SetUpControl();
        }

        #region control setup
        /// <summary>
        /// Refreshes the list view, creates a new add-signal dialog under a wait cursor, hooks its
        /// UpdateSignals callback to UpdateSignalList so additions appear in the view, and copies
        /// the cached graph settings into their controls.
        /// </summary>
        private void SetUpControl()
        {
            UpdateSignalList();
            this.Cursor = Cursors.WaitCursor;
            SignalDialog = new AddSignalDBCForm(_availableChannels,
                                                _SignalList,
                                                null,
                                                false,
                                                true);
            this.Cursor = Cursors.Default;
            // Without this callback, signals added in the dialog would reach the list but not the
            // list view.
            SignalDialog.UpdateSignals = UpdateSignalList;
            this.ui_txtBufferSize.Text = _ringBufferSize.ToString();
            this.ui_ckBoxDataCursor.CheckState = _dataCursorEnabled ? System.Windows.Forms.CheckState.Checked : System.Windows.Forms.CheckState.Unchecked;
            this.ui_chkBoxYaxisVisible.CheckState = _yAxisVisible ? System.Windows.Forms.CheckState.Checked : System.Windows.Forms.CheckState.Unchecked;
        }
        #endregion control setup

        #region button actions
        /// <summary>
        /// Opens the add-signal dialog, refusing to do so while no database is loaded.
        /// </summary>
        public void AddSignalButton_Click(object sender, System.EventArgs e)
        {
            try
            {
                // An empty database list is turned into a NullReferenceException so the catch
                // below shows it in the same error box as any other null failure.
                if (DataBasesManager.Instance.DataBaseListGetCount() == 0)
                    throw new NullReferenceException("Database ArrayList is null");

                SignalDialog.ShowDialog(this);
                // ASSDBCLICKED is reset to false after the dialog closes so it starts cleared the
                // next time.
                if (SignalDialog.ASSDBCLICKED == true)
                    SignalDialog.ASSDBCLICKED = false;
            }
            catch (NullReferenceException error)
            {
                MessageBox.Show(this, error.Message.ToString(), "Error!",
                            MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

        }

        /// <summary>
        /// Clears the view and adds one ExtendedLVItem per signal, so view order follows
        /// _SignalList order; the colour swatch ends up showing the last signal's colour. A null
        /// list leaves the view empty.
        /// </summary>
        public void UpdateSignalList()
        {
            this.SignalslistView.Items.Clear();

            if (_SignalList != null)
            {
                foreach (DBCSignal singleSignal in _SignalList)
                {
                    try
                    {
                        ui_txtSignalColor.BackColor = singleSignal.SignalColor;
                    }
                    catch (ArgumentException)
                    {
                    }
                    ui_txtSignalColor.BackColor = singleSignal.SignalColor;
                    SignalslistView.Items.Add(new ExtendedLVItem(singleSignal));
                }
                SignalslistView.Invalidate();
            }
        }


        /// <summary>
        /// For each selected row, removes the signal it refers to (matched by reference through
        /// SignalRef) from _SignalList, then removes the row itself.
        /// </summary>
        private void DeleteSignalsbutton_Click(object sender, System.EventArgs e)
        {
            if (SignalslistView.SelectedItems.Count > 0)
            {
                foreach (ExtendedLVItem selectedListItem in SignalslistView.SelectedItems)
                {
                    foreach (DBCSignal singleSignal in _SignalList)
                    {
                        if (((ExtendedLVItem)selectedListItem).SignalRef == singleSignal)
                        {
                            _SignalList.Remove(singleSignal);
                            // Leaving the inner loop right after Remove stops enumeration of the
                            // modified List, which would otherwise throw
                            // InvalidOperationException.
                            break;
                        }
                    }
                    SignalslistView.Items.Remove(selectedListItem);
                }
                // Blanks the labels and disables the settings panel, since the rows it may have
                // shown are gone.
                ClearGUISignalSettings();
            }
        }
        #endregion button actions

        #region MOUSE & OTHER EVENTS
        /// <summary>
        /// Saves edits into the old signal, then makes the signal of the last selected row the new
        /// _EditingSignal; for example, selecting rows A and B leaves B as _EditingSignal. If
        /// nothing was ever edited and nothing is selected, no step runs.
        /// </summary>
        private void SignalslistView_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (_EditingSignal != null)
            {
                // This must come before _EditingSignal is reassigned below, or the edits would be
                // written into the newly selected signal.
                GUIToData(); // Save the data first before change selected signal
            }

            // Blanking the display-type text matters because GUIToData skips display type when
            // that text is empty, so a multi-selection does not copy one signal's type to all of
            // them until the user picks one.
            if (SignalslistView.SelectedItems.Count > 1)
            {
                ui_cmbDisplayType.Text = "";
                this.ui_txtSignalColor.BackColor = Color.Black;
            }

            foreach (ExtendedLVItem selectedListItem in SignalslistView.SelectedItems)
            {
                foreach (DBCSignal singleSignal in _SignalList)
                {
                    if (((ExtendedLVItem)selectedListItem).SignalRef == singleSignal)
                    {
                        _EditingSignal = singleSignal;
                        break;
                    }
                }
            }
            if (_EditingSignal != null)
            {
                if (SignalslistView.SelectedItems.Count != 0)
                {
                    this.SignalSettingsgroupBox.Enabled = true;
                    DataToGUI();
                }
                else
                {
                    // Reached when the selection was cleared after a signal had been edited;
                    // disables the settings panel.
                    ClearGUISignalSettings();
                }
            }
        }
        /// <summary>
        /// With one row selected, fills the identity labels and the mode's settings from
        /// _EditingSignal; with several rows it only blanks the identity fields through ClearGUI.
        /// </summary>
        private void DataToGUI()
        {
            if (SignalslistView.SelectedItems.Count > 1)
            {
                ClearGUI();
            }
            else
            {
                ui_txtShortName.Enabled = true;
                SignalNameView.Text  = _EditingSignal.strSignalName;
                SignalIDView.Text    = _EditingSignal.CanId_32bit.ToString();
                MessageNameView.Text = _EditingSignal.MessageName;
                // An empty short name is shown as message and signal name joined by a dot, e.g.
                // message "EngineData" and signal "Rpm" give "EngineData.Rpm".
                if (_EditingSignal.ShortName == null || _EditingSignal.ShortName == "")
                {
                    ui_txtShortName.Text = _EditingSignal.MessageName + "." + _EditingSignal.strSignalName;
                }
                else
                {
                    ui_txtShortName.Text = _EditingSignal.ShortName;
                }
                ui_softwareChannel.Text = _EditingSignal.SoftwareChannel.ToString();
                this.ui_txtSignalColor.BackColor = _EditingSignal.SignalColor;

                if (_openedFrom.ToLower().Equals("data"))
                {
                    this.ui_cmbDisplayType.Enabled = true;
                    // The enum's integer value is used as the combo index, so DisplayTypes order
                    // must match the items Physical, Raw Dec, Raw Hex and Symbolic.
                    ui_cmbDisplayType.SelectedIndex = (int)_EditingSignal.DisplayType;
                    ui_cmbDisplayType.Text          = _EditingSignal.DisplayType.ToString();
                    dataSignalSettingsCtrl1.EnableTimeToLive(true);
                    dataSignalSettingsCtrl1.TimeToLive = _EditingSignal.TimeToLive;
                    ui_sgnGraphBox.Enabled = false;
                }
                else if (_openedFrom.ToLower().Equals("graph"))
                {
                    this.ui_cmbDisplayType.Enabled = false;
                    ui_sgnGraphBox.Enabled = true;
                    this.ui_txtBufferSize.Text = _EditingSignal.RingBufferSize.ToString();
                    // The cached fields follow the loaded signal so that the next SetUpControl
                    // call shows these values again.
                    _ringBufferSize = _EditingSignal.RingBufferSize;
                    this.ui_ckBoxDataCursor.CheckState = (_EditingSignal.DataCursorEnabled ? System.Windows.Forms.CheckState.Checked : System.Windows.Forms.CheckState.Unchecked);
                    _dataCursorEnabled = _EditingSignal.DataCursorEnabled;
                    this.ui_chkBoxYaxisVisible.CheckState = _EditingSignal.YAxisVisible ? System.Windows.Forms.CheckState.Checked : System.Windows.Forms.CheckState.Unchecked;
                    _yAxisVisible = _EditingSignal.YAxisVisible;
                }
                SignalslistView.Update();
            }
        }


        /// <summary>
        /// Blanks the message, signal and ID labels and the short name, and disables the short-name
        /// box; display type, colour and mode settings are left unchanged.
        /// </summary>
        private void ClearGUI()
        {
            MessageNameView.Text = "";
            SignalNameView.Text = "";
            SignalIDView.Text = "";
            ui_txtShortName.Text = "";
            ui_txtShortName.Enabled = false;
        }

        /// <summary>
        /// Also disables the whole settings group and resets the colour swatch to black.
        /// </summary>
        private void ClearGUISignalSettings()
        {
            ClearGUI();
            SignalSettingsgroupBox.Enabled = false;
            ui_txtSignalColor.BackColor = Color.Black;
        }

        /// <summary>
        /// Copies the control values into _EditingSignal. The short name is written only when it is
        /// non-empty and at most one row is selected, so a multi-selection never gives every signal
        /// the same name. Display type is written only when the combo has text. Time-to-live,
        /// buffer size, data cursor and Y-axis are written in either mode, so in data mode a signal
        /// also receives the graph controls' current values.
        /// </summary>
        private void GUIToData()
        {
            if (ui_txtShortName.Text != "" && SignalslistView.SelectedItems.Count <= 1)
            {
                _EditingSignal.ShortName = ui_txtShortName.Text;
            }

            if (ui_cmbDisplayType.Text != "")
            {
                _EditingSignal.DisplayType = (CANLib.DisplayTypes)ui_cmbDisplayType.SelectedIndex;
            }
            if (_EditingSignal != null)
            {
                _EditingSignal.TimeToLive = dataSignalSettingsCtrl1.TimeToLive;
                _EditingSignal.RingBufferSize = Convert.ToInt32(ui_txtBufferSize.Text, System.Globalization.CultureInfo.CurrentCulture);
                _EditingSignal.DataCursorEnabled = (this.ui_ckBoxDataCursor.CheckState == System.Windows.Forms.CheckState.Checked ? true : false);
                _EditingSignal.YAxisVisible = (this.ui_chkBoxYaxisVisible.CheckState == System.Windows.Forms.CheckState.Checked ? true : false);
            }
        }

        /// <summary>
        /// Saves the selected signal's edits, then clears the view and disables the panel; the
        /// designer-set DialogResult closes the form, and the signals remain in _SignalList for
        /// GetSignalList.
        /// </summary>
        private void Okbutton_Click(object sender, System.EventArgs e)
        {
            if (SignalslistView.SelectedItems.Count > 0)
            {
                GUIToData(); // Save the data first
            }
            this.SignalslistView.Items.Clear();
            this.SignalSettingsgroupBox.Enabled = false;
        }

        /// <summary>
        /// clickevent for delete all signals from the list
        /// </summary>
        private void DeleteAllSign_Click(object sender, System.EventArgs e)
        {
            // Clears the list object itself, so a list passed in through SetSignals is emptied for
            // the caller too.
            _SignalList.Clear();
            SignalslistView.Items.Clear();
            ClearGUISignalSettings();
        }



        /// <summary>
        /// Opens the help topic for the current mode; any other mode shows nothing.
        /// </summary>
        private void helpbutton_Click(object sender, System.EventArgs e)
        {
            if (_openedFrom.ToLower().Equals("data"))
            {
                // data form
                Help.ShowHelp(this, "Documentation\\CanTraceHelp.chm", HelpNavigator.Topic, "Database functions.htm#conf");
            }
            else if (_openedFrom.ToLower().Equals("graph"))
            {
                // graph form
                Help.ShowHelp(this, "Documentation\\CanTraceHelp.chm", HelpNavigator.Topic,
                    "Graph.htm");
            }
        }

        /// <summary>
        /// Wired to the list view's MouseDown event. With several rows selected, pushes the current
        /// control values into every selected signal first, then writes into _EditingSignal again.
        /// </summary>
        private void ckbData_MouseClick(object sender, MouseEventArgs e)
        {
            if (SignalslistView.SelectedItems.Count > 1)
            {
                // Several items selected
                SelectSeveralItemsForConfiguration();
            }

            GUIToData();
        }

        /// <summary>
        /// Makes each selected signal the _EditingSignal in turn and calls GUIToData for it, so all
        /// of them receive the control values; afterwards _EditingSignal is the last selected
        /// signal.
        /// </summary>
        private void SelectSeveralItemsForConfiguration()
        {
            // Only save data for when several items are selected
             if (SignalslistView.SelectedItems.Count > 1)
             {
                 foreach (ExtendedLVItem selectedListItem in SignalslistView.SelectedItems)
                 {
                     foreach (DBCSignal singleSignal in _SignalList)
                     {
                         if (((ExtendedLVItem)selectedListItem).SignalRef == singleSignal)
                         {
                             _EditingSignal = singleSignal;
                             break;
                         }
                     }
                     GUIToData();
                 }
             }
        }

        /// <summary>
        /// An emptied short name is replaced by the plain signal name (not the dotted form
        /// DataToGUI shows) and stored at once.
        /// </summary>
        private void ShortNametextBox_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (ui_txtShortName.Text == "")
            {
                ui_txtShortName.Text = _EditingSignal.strSignalName;
                _EditingSignal.ShortName = ui_txtShortName.Text;
            }
        }

        private void AssignToChannelComBox_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (SignalslistView.SelectedItems.Count > 1)
            {
                SeveralSelectedItemsSelected();
            }
        }

        /// <summary>
        /// With several rows selected, a new display type is applied to every one of them; with a
        /// single row it is saved later by GUIToData.
        /// </summary>
        private void DisplayTypeComBox_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (SignalslistView.SelectedItems.Count > 1)
            {
                SeveralSelectedItemsSelected();
            }
        }

        /// <summary>
        /// For each selected signal, sets the display type from the combo when it has text and then
        /// runs GUIToData, leaving _EditingSignal on the last selected signal.
        /// </summary>
        private void SeveralSelectedItemsSelected()
        {
            // Only save data for when several items are selected
                foreach (ExtendedLVItem selectedListItem in SignalslistView.SelectedItems)
                {
                    foreach (DBCSignal singleSignal in _SignalList)
                    {
                        if (((ExtendedLVItem)selectedListItem).SignalRef == singleSignal)
                        {
                            _EditingSignal = singleSignal;
                            break;
                        }
                    }
                    if (this.ui_cmbDisplayType.Text != "")
                    {
                        _EditingSignal.DisplayType = (CANLib.DisplayTypes)ui_cmbDisplayType.SelectedIndex;
                    }
                    GUIToData();
                }
        }
        #endregion Sub-Methods

        #region GRAPH SETTINGS

        // - CALLED FROM DOUBLECLICK ON SignalslistView
        // - CALLED FROM btnColor_Click_1 

        // OPEN COLOR DIALOG FOR GRAPH SIGNALS
        private void OpenColorDialog()
        {
            // CREATE NEW DIALOG
            colorGraphDialog = new ColorDialog();

            // SET INITIAL SIGNAL COLOR TO DIALOG COLOR 
            colorGraphDialog.Color = _EditingSignal.SignalColor;

            //IF CLICKED OK 
            if (colorGraphDialog.ShowDialog(this) == DialogResult.OK)
            {
                // IF THERE ARE SIGNALS
                if (this.SignalslistView.SelectedItems.Count >= 1)
                {
                    // FOR EACH SELECTED SIGNAL
                    foreach (ExtendedLVItem selectedListItem in SignalslistView.SelectedItems)
                    {
                        // FOR EACH SIGNAL CHECK THE SELECTED ONE
                        foreach (DBCSignal singleSignal in _SignalList)
                        {
                            // CHECK WITH THE SELECTED ITEM
                            if (((ExtendedLVItem)selectedListItem).SignalRef == singleSignal)
                            {
                                // SET EDITING SIGNAL TO THE SELECTED SIGNAL
                                _EditingSignal = singleSignal;
                                // The chosen colour goes to every selected signal, not only
                                // _EditingSignal, and the swatch shows it.
                                _EditingSignal.SignalColor = colorGraphDialog.Color;

                                // SET TXT SIGNAL COLOR
                                ui_txtSignalColor.BackColor = colorGraphDialog.Color;


                                break;
                            }
                        }
                    }
                }
            }//EOF OPEN dialog OK
        }

        // TRIGGERED ON DOUBLE CLICK EVENT FOR SignalslistView
        private void SignalslistView_DoubleClick(object sender, System.EventArgs e)
        {
            // Double-click opens the colour dialog only in graph mode and only after some signal
            // has been loaded for editing.
            if (_EditingSignal != null)
            {
                if (_openedFrom.ToLower().Equals("graph"))
                {
                    OpenColorDialog();
                }
            }
        }

        /// <summary>
        /// Raises CopySignalsEvent with a fresh list, appends each returned signal that Contains
        /// does not already find (using DBCSignal equality), then rebuilds the view.
        /// </summary>
        private void CopySettings_Click(object sender, System.EventArgs e)
        {
            List<DBCSignal> copiedSignals = new List<DBCSignal>();
            CopySignalsEvent(copiedSignals);
            if (copiedSignals != null && copiedSignals.Count > 0)
            {
                foreach (DBCSignal copiedSignal in copiedSignals)
                {
                    if (!_SignalList.Contains(copiedSignal))
                    {
                        _SignalList.Add(copiedSignal);
                    }
                }
            }
            UpdateSignalList();
        }

        // TRIGGERED ON CLICK EVENT FOR btnColor
        private void btnColor_Click_1(object sender, System.EventArgs e)
        {
            if (_EditingSignal != null)
            {
                OpenColorDialog();
            }
        }
        #endregion

        #endregion winform

        #region properties

        /// <summary>
        /// Returns the live list instance, including every edit made in the form.
        /// </summary>
        public List<DBCSignal> GetSignalList()
        {
            return this._SignalList;
        }

        #endregion

        #region called from outside

        /// <summary>
        /// Chooses the settings panel by mode and relabels the copy button; in graph mode the graph
        /// box is moved to the data control's position so it takes that place. SetUpControl then
        /// rebuilds the view and dialog from the list given to SetSignals.
        /// </summary>
        protected override void OnShown(EventArgs e)
        {
            if (_openedFrom.ToLower().Equals("data"))
            {
                // Configure signals from data window!
                CopySettings.Text = "Copy from Graph";
                ui_sgnGraphBox.Hide();
                dataSignalSettingsCtrl1.Show();
            }
            else if (_openedFrom.ToLower().Equals("graph"))
            {
                // Configure signals from graph window!
                CopySettings.Text = "Copy from Data";
                dataSignalSettingsCtrl1.Hide();
                ui_sgnGraphBox.Location = dataSignalSettingsCtrl1.Location;
                ui_sgnGraphBox.Show();
            }
            SetUpControl(); // To update signal list
            ClearGUI();
        }


        /// <summary>
        /// Only stores the references; nothing is shown until OnShown runs, so this must be called
        /// before the form is displayed.
        /// </summary>
        public void SetSignals(string ControlName, List<DBCSignal> _SignalArrayList, string[] availableChannels)
        {
            _openedFrom = ControlName;
            _SignalList = _SignalArrayList;
            _availableChannels = availableChannels;
        }

        /// <summary>
        /// Starts a new empty list, which leaves the caller's list untouched, and rebuilds the
        /// dialog around it.
        /// </summary>
        public void Clear()
        {
            SignalslistView.Items.Clear();
            _SignalList = new List<DBCSignal>();
            SetUpControl();
        }
        #endregion Called from outside



        #region EXTENSIONS


        


        /// <summary>
        /// Keeps the cached buffer size in step with the numeric box.
        /// </summary>
        private void ui_txtBufferSize_ValueChanged(object sender, EventArgs e)
        {
            _ringBufferSize = Convert.ToInt32(this.ui_txtBufferSize.Text, System.Globalization.CultureInfo.CurrentCulture);
        }

        /// <summary>
        /// Only the Checked and Unchecked states are handled; any other state keeps the previous
        /// value.
        /// </summary>
        private void ui_ckBoxDataCursor_CheckedChanged(object sender, EventArgs e)
        {
            if (this.ui_ckBoxDataCursor.CheckState == CheckState.Checked)
            {
                _dataCursorEnabled = true;
            }
            else if (this.ui_ckBoxDataCursor.CheckState == CheckState.Unchecked)
            {
                _dataCursorEnabled = false;
            }
        }

        /// <summary>
        /// Only the Checked and Unchecked states are handled; any other state keeps the previous
        /// value.
        /// </summary>
        private void ui_chkBoxYaxisVisible_CheckedChanged(object sender, EventArgs e)
        {
            if (this.ui_chkBoxYaxisVisible.CheckState == CheckState.Checked)
            {
                _yAxisVisible = true;
                
            }
            else if (this.ui_chkBoxYaxisVisible.CheckState == CheckState.Unchecked)
            {
                _yAxisVisible = false;
                
            }
        }

        private void dataSignalSettingsCtrl1_Load(object sender, EventArgs e)
        {

        }

        #endregion EXTENSIONS

        #region cleanup

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The designer container is disposed only on an explicit dispose, and only when it
            // exists.
            if (disposing == true)
                if (components != null)
                    components.Dispose();
            base.Dispose(disposing);
        }
        #endregion cleanup

        #region Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.SignalsgroupBox = new System.Windows.Forms.GroupBox();
            this.CopySettings = new System.Windows.Forms.Button();
            this.DeleteAllSign = new System.Windows.Forms.Button();
            this.DeleteSignalsbutton = new System.Windows.Forms.Button();
            this.AddSignalButton = new System.Windows.Forms.Button();
            this.SignalslistView = new System.Windows.Forms.ListView();
            this.SignalNameHeader = new System.Windows.Forms.ColumnHeader();
            this.MessageHeader = new System.Windows.Forms.ColumnHeader();
            this.DatabaseHeader = new System.Windows.Forms.ColumnHeader();
            this.TxNodeHeader = new System.Windows.Forms.ColumnHeader();
            this.Okbutton = new System.Windows.Forms.Button();
            this.CancelbuttonData = new System.Windows.Forms.Button();
            this.helpbutton = new System.Windows.Forms.Button();
            this.colorGraphDialog = new System.Windows.Forms.ColorDialog();
            this.MessageNamelabel = new System.Windows.Forms.Label();
            this.SignalIDLabel = new System.Windows.Forms.Label();
            this.SignalNamelabel = new System.Windows.Forms.Label();
            this.ShortNamelabel = new System.Windows.Forms.Label();
            this.ui_txtShortName = new System.Windows.Forms.TextBox();
            this.SignalIDView = new System.Windows.Forms.Label();
            this.SignalNameView = new System.Windows.Forms.Label();
            this.MessageNameView = new System.Windows.Forms.Label();
            this.DisplayTypelabel = new System.Windows.Forms.Label();
            this.ui_cmbDisplayType = new System.Windows.Forms.ComboBox();
            this.SignalSettingsgroupBox = new System.Windows.Forms.GroupBox();
            this.ui_sgnGraphBox = new System.Windows.Forms.GroupBox();
            this.ui_chkBoxYaxisVisible = new System.Windows.Forms.CheckBox();
            this.ui_lblyAxisVisible = new System.Windows.Forms.Label();
            this.ui_ckBoxDataCursor = new System.Windows.Forms.CheckBox();
            this.ui_lblDataCursor = new System.Windows.Forms.Label();
            this.ui_txtBufferSize = new System.Windows.Forms.NumericUpDown();
            this.ui_lblBufferSize = new System.Windows.Forms.Label();
            this.ui_softwareChannel = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.ui_txtSignalColor = new System.Windows.Forms.TextBox();
            this.btnColor = new System.Windows.Forms.Button();
            this.dataSignalSettingsCtrl1 = new CanCommon.DataSignalSettingsCtrl();
            this.SignalsgroupBox.SuspendLayout();
            this.SignalSettingsgroupBox.SuspendLayout();
            this.ui_sgnGraphBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ui_txtBufferSize)).BeginInit();
            this.SuspendLayout();
            // 
            // SignalsgroupBox
            // 
            this.SignalsgroupBox.Controls.Add(this.CopySettings);
            this.SignalsgroupBox.Controls.Add(this.DeleteAllSign);
            this.SignalsgroupBox.Controls.Add(this.DeleteSignalsbutton);
            this.SignalsgroupBox.Controls.Add(this.AddSignalButton);
            this.SignalsgroupBox.Controls.Add(this.SignalslistView);
            this.SignalsgroupBox.Location = new System.Drawing.Point(10, 9);
            this.SignalsgroupBox.Name = "SignalsgroupBox";
            this.SignalsgroupBox.Size = new System.Drawing.Size(540, 440);
            this.SignalsgroupBox.TabIndex = 0;
            this.SignalsgroupBox.TabStop = false;
            this.SignalsgroupBox.Text = "Signals";
            // 
            // CopySettings
            // 
            this.CopySettings.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.CopySettings.Location = new System.Drawing.Point(10, 403);
            this.CopySettings.Name = "CopySettings";
            this.CopySettings.Size = new System.Drawing.Size(152, 26);
            this.CopySettings.TabIndex = 13;
            this.CopySettings.Text = "Copy from Data...";
            this.CopySettings.UseVisualStyleBackColor = true;
            this.CopySettings.Click += new System.EventHandler(this.CopySettings_Click);
            // 
            // DeleteAllSign
            // 
            this.DeleteAllSign.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.DeleteAllSign.Location = new System.Drawing.Point(408, 403);
            this.DeleteAllSign.Name = "DeleteAllSign";
            this.DeleteAllSign.Size = new System.Drawing.Size(125, 26);
            this.DeleteAllSign.TabIndex = 3;
            this.DeleteAllSign.Text = "D&elete All Signals";
            this.DeleteAllSign.Click += new System.EventHandler(this.DeleteAllSign_Click);
            // 
            // DeleteSignalsbutton
            // 
            this.DeleteSignalsbutton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.DeleteSignalsbutton.Location = new System.Drawing.Point(282, 403);
            this.DeleteSignalsbutton.Name = "DeleteSignalsbutton";
            this.DeleteSignalsbutton.Size = new System.Drawing.Size(119, 26);
            this.DeleteSignalsbutton.TabIndex = 2;
            this.DeleteSignalsbutton.Text = "&Delete Signal(s)";
            this.DeleteSignalsbutton.Click += new System.EventHandler(this.DeleteSignalsbutton_Click);
            // 
            // AddSignalButton
            // 
            this.AddSignalButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.AddSignalButton.Location = new System.Drawing.Point(169, 403);
            this.AddSignalButton.Name = "AddSignalButton";
            this.AddSignalButton.Size = new System.Drawing.Size(106, 26);
            this.AddSignalButton.TabIndex = 1;
            this.AddSignalButton.Text = "&Add Signals ...";
            this.AddSignalButton.Click += new System.EventHandler(this.AddSignalButton_Click);
            // 
            // SignalslistView
            // 
            this.SignalslistView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.SignalNameHeader,
            this.MessageHeader,
            this.DatabaseHeader,
            this.TxNodeHeader});
            this.SignalslistView.FullRowSelect = true;
            this.SignalslistView.HideSelection = false;
            this.SignalslistView.Location = new System.Drawing.Point(10, 18);
            this.SignalslistView.Name = "SignalslistView";
            this.SignalslistView.Size = new System.Drawing.Size(523, 377);
            this.SignalslistView.TabIndex = 0;
            this.SignalslistView.UseCompatibleStateImageBehavior = false;
            this.SignalslistView.View = System.Windows.Forms.View.Details;
            this.SignalslistView.SelectedIndexChanged += new System.EventHandler(this.SignalslistView_SelectedIndexChanged);
            this.SignalslistView.DoubleClick += new System.EventHandler(this.SignalslistView_DoubleClick);
            this.SignalslistView.MouseDown += new System.Windows.Forms.MouseEventHandler(this.ckbData_MouseClick);
            // 
            // SignalNameHeader
            // 
            this.SignalNameHeader.Text = "SignalName";
            this.SignalNameHeader.Width = 135;
            // 
            // MessageHeader
            // 
            this.MessageHeader.Text = "Message";
            this.MessageHeader.Width = 98;
            // 
            // DatabaseHeader
            // 
            this.DatabaseHeader.Text = "Database";
            this.DatabaseHeader.Width = 87;
            // 
            // TxNodeHeader
            // 
            this.TxNodeHeader.Text = "Tx Node";
            // 
            // Okbutton
            // 
            this.Okbutton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.Okbutton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.Okbutton.Location = new System.Drawing.Point(617, 459);
            this.Okbutton.Name = "Okbutton";
            this.Okbutton.Size = new System.Drawing.Size(90, 27);
            this.Okbutton.TabIndex = 1;
            this.Okbutton.Text = "&OK";
            this.Okbutton.Click += new System.EventHandler(this.Okbutton_Click);
            // 
            // CancelbuttonData
            // 
            this.CancelbuttonData.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.CancelbuttonData.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.CancelbuttonData.Location = new System.Drawing.Point(713, 459);
            this.CancelbuttonData.Name = "CancelbuttonData";
            this.CancelbuttonData.Size = new System.Drawing.Size(90, 27);
            this.CancelbuttonData.TabIndex = 2;
            this.CancelbuttonData.Text = "&Cancel";
            // 
            // helpbutton
            // 
            this.helpbutton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.helpbutton.Location = new System.Drawing.Point(809, 459);
            this.helpbutton.Name = "helpbutton";
            this.helpbutton.Size = new System.Drawing.Size(90, 27);
            this.helpbutton.TabIndex = 4;
            this.helpbutton.Text = "&Help";
            this.helpbutton.Click += new System.EventHandler(this.helpbutton_Click);
            // 
            // MessageNamelabel
            // 
            this.MessageNamelabel.Location = new System.Drawing.Point(11, 28);
            this.MessageNamelabel.Name = "MessageNamelabel";
            this.MessageNamelabel.Size = new System.Drawing.Size(77, 18);
            this.MessageNamelabel.TabIndex = 0;
            this.MessageNamelabel.Text = "Message:";
            // 
            // SignalIDLabel
            // 
            this.SignalIDLabel.Location = new System.Drawing.Point(11, 80);
            this.SignalIDLabel.Name = "SignalIDLabel";
            this.SignalIDLabel.Size = new System.Drawing.Size(77, 18);
            this.SignalIDLabel.TabIndex = 12;
            this.SignalIDLabel.Text = "Signal ID:";
            // 
            // SignalNamelabel
            // 
            this.SignalNamelabel.Location = new System.Drawing.Point(11, 55);
            this.SignalNamelabel.Name = "SignalNamelabel";
            this.SignalNamelabel.Size = new System.Drawing.Size(89, 19);
            this.SignalNamelabel.TabIndex = 1;
            this.SignalNamelabel.Text = "Signal name:";
            // 
            // ShortNamelabel
            // 
            this.ShortNamelabel.Location = new System.Drawing.Point(11, 138);
            this.ShortNamelabel.Name = "ShortNamelabel";
            this.ShortNamelabel.Size = new System.Drawing.Size(86, 19);
            this.ShortNamelabel.TabIndex = 2;
            this.ShortNamelabel.Text = "Short Name:";
            // 
            // ui_txtShortName
            // 
            this.ui_txtShortName.Location = new System.Drawing.Point(95, 135);
            this.ui_txtShortName.Name = "ui_txtShortName";
            this.ui_txtShortName.Size = new System.Drawing.Size(230, 22);
            this.ui_txtShortName.TabIndex = 3;
            this.ui_txtShortName.WordWrap = false;
            this.ui_txtShortName.Validating += new System.ComponentModel.CancelEventHandler(this.ShortNametextBox_Validating);
            // 
            // SignalIDView
            // 
            this.SignalIDView.Location = new System.Drawing.Point(96, 80);
            this.SignalIDView.Name = "SignalIDView";
            this.SignalIDView.Size = new System.Drawing.Size(230, 18);
            this.SignalIDView.TabIndex = 4;
            // 
            // SignalNameView
            // 
            this.SignalNameView.Location = new System.Drawing.Point(96, 55);
            this.SignalNameView.Name = "SignalNameView";
            this.SignalNameView.Size = new System.Drawing.Size(230, 19);
            this.SignalNameView.TabIndex = 4;
            // 
            // MessageNameView
            // 
            this.MessageNameView.Location = new System.Drawing.Point(98, 28);
            this.MessageNameView.Name = "MessageNameView";
            this.MessageNameView.Size = new System.Drawing.Size(231, 18);
            this.MessageNameView.TabIndex = 5;
            // 
            // DisplayTypelabel
            // 
            this.DisplayTypelabel.Location = new System.Drawing.Point(11, 170);
            this.DisplayTypelabel.Name = "DisplayTypelabel";
            this.DisplayTypelabel.Size = new System.Drawing.Size(77, 18);
            this.DisplayTypelabel.TabIndex = 10;
            this.DisplayTypelabel.Text = "Display:";
            // 
            // ui_cmbDisplayType
            // 
            this.ui_cmbDisplayType.Items.AddRange(new object[] {
            "Physical",
            "Raw Dec",
            "Raw Hex",
            "Symbolic"});
            this.ui_cmbDisplayType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ui_cmbDisplayType.Location = new System.Drawing.Point(95, 166);
            this.ui_cmbDisplayType.Name = "ui_cmbDisplayType";
            this.ui_cmbDisplayType.Size = new System.Drawing.Size(145, 24);
            this.ui_cmbDisplayType.TabIndex = 11;
            this.ui_cmbDisplayType.SelectedIndexChanged += new System.EventHandler(this.DisplayTypeComBox_SelectedIndexChanged);
            // 
            // SignalSettingsgroupBox
            // 
            this.SignalSettingsgroupBox.Controls.Add(this.ui_sgnGraphBox);
            this.SignalSettingsgroupBox.Controls.Add(this.ui_softwareChannel);
            this.SignalSettingsgroupBox.Controls.Add(this.label1);
            this.SignalSettingsgroupBox.Controls.Add(this.ui_cmbDisplayType);
            this.SignalSettingsgroupBox.Controls.Add(this.dataSignalSettingsCtrl1);
            this.SignalSettingsgroupBox.Controls.Add(this.DisplayTypelabel);
            this.SignalSettingsgroupBox.Controls.Add(this.MessageNameView);
            this.SignalSettingsgroupBox.Controls.Add(this.SignalNameView);
            this.SignalSettingsgroupBox.Controls.Add(this.SignalIDView);
            this.SignalSettingsgroupBox.Controls.Add(this.ui_txtShortName);
            this.SignalSettingsgroupBox.Controls.Add(this.ShortNamelabel);
            this.SignalSettingsgroupBox.Controls.Add(this.SignalNamelabel);
            this.SignalSettingsgroupBox.Controls.Add(this.SignalIDLabel);
            this.SignalSettingsgroupBox.Controls.Add(this.MessageNamelabel);
            this.SignalSettingsgroupBox.Enabled = false;
            this.SignalSettingsgroupBox.Location = new System.Drawing.Point(557, 14);
            this.SignalSettingsgroupBox.Name = "SignalSettingsgroupBox";
            this.SignalSettingsgroupBox.Size = new System.Drawing.Size(336, 435);
            this.SignalSettingsgroupBox.TabIndex = 3;
            this.SignalSettingsgroupBox.TabStop = false;
            this.SignalSettingsgroupBox.Text = "Signal Settings";
            // 
            // ui_sgnGraphBox
            // 
            this.ui_sgnGraphBox.Controls.Add(this.ui_chkBoxYaxisVisible);
            this.ui_sgnGraphBox.Controls.Add(this.ui_lblyAxisVisible);
            this.ui_sgnGraphBox.Controls.Add(this.ui_ckBoxDataCursor);
            this.ui_sgnGraphBox.Controls.Add(this.ui_txtSignalColor);
            this.ui_sgnGraphBox.Controls.Add(this.ui_lblDataCursor);
            this.ui_sgnGraphBox.Controls.Add(this.ui_txtBufferSize);
            this.ui_sgnGraphBox.Controls.Add(this.ui_lblBufferSize);
            this.ui_sgnGraphBox.Controls.Add(this.btnColor);
            this.ui_sgnGraphBox.Location = new System.Drawing.Point(7, 241);
            this.ui_sgnGraphBox.Name = "ui_sgnGraphBox";
            this.ui_sgnGraphBox.Size = new System.Drawing.Size(325, 150);
            this.ui_sgnGraphBox.TabIndex = 24;
            this.ui_sgnGraphBox.TabStop = false;
            this.ui_sgnGraphBox.Text = "Graph Settings";
            // 
            // ui_chkBoxYaxisVisible
            // 
            this.ui_chkBoxYaxisVisible.AutoSize = true;
            this.ui_chkBoxYaxisVisible.Location = new System.Drawing.Point(115, 92);
            this.ui_chkBoxYaxisVisible.Name = "ui_chkBoxYaxisVisible";
            this.ui_chkBoxYaxisVisible.Size = new System.Drawing.Size(18, 17);
            this.ui_chkBoxYaxisVisible.TabIndex = 5;
            this.ui_chkBoxYaxisVisible.UseVisualStyleBackColor = true;
            this.ui_chkBoxYaxisVisible.CheckedChanged += new System.EventHandler(this.ui_chkBoxYaxisVisible_CheckedChanged);
            // 
            // ui_lblyAxisVisible
            // 
            this.ui_lblyAxisVisible.AutoSize = true;
            this.ui_lblyAxisVisible.Location = new System.Drawing.Point(11, 92);
            this.ui_lblyAxisVisible.Name = "ui_lblyAxisVisible";
            this.ui_lblyAxisVisible.Size = new System.Drawing.Size(96, 17);
            this.ui_lblyAxisVisible.TabIndex = 4;
            this.ui_lblyAxisVisible.Text = "Y-Axis Visible:";
            // 
            // ui_ckBoxDataCursor
            // 
            this.ui_ckBoxDataCursor.AutoSize = true;
            this.ui_ckBoxDataCursor.Location = new System.Drawing.Point(115, 69);
            this.ui_ckBoxDataCursor.Name = "ui_ckBoxDataCursor";
            this.ui_ckBoxDataCursor.Size = new System.Drawing.Size(18, 17);
            this.ui_ckBoxDataCursor.TabIndex = 3;
            this.ui_ckBoxDataCursor.UseVisualStyleBackColor = true;
            this.ui_ckBoxDataCursor.CheckedChanged += new System.EventHandler(this.ui_ckBoxDataCursor_CheckedChanged);
            // 
            // ui_lblDataCursor
            // 
            this.ui_lblDataCursor.AutoSize = true;
            this.ui_lblDataCursor.Location = new System.Drawing.Point(11, 69);
            this.ui_lblDataCursor.Name = "ui_lblDataCursor";
            this.ui_lblDataCursor.Size = new System.Drawing.Size(88, 17);
            this.ui_lblDataCursor.TabIndex = 2;
            this.ui_lblDataCursor.Text = "Data Cursor:";
            // 
            // ui_txtBufferSize
            // 
            this.ui_txtBufferSize.Location = new System.Drawing.Point(91, 32);
            this.ui_txtBufferSize.Maximum = new decimal(new int[] {
            10000000,
            0,
            0,
            0});
            this.ui_txtBufferSize.Name = "ui_txtBufferSize";
            this.ui_txtBufferSize.Size = new System.Drawing.Size(144, 22);
            this.ui_txtBufferSize.TabIndex = 1;
            this.ui_txtBufferSize.ValueChanged += new System.EventHandler(this.ui_txtBufferSize_ValueChanged);
            // 
            // ui_lblBufferSize
            // 
            this.ui_lblBufferSize.AutoSize = true;
            this.ui_lblBufferSize.Location = new System.Drawing.Point(11, 35);
            this.ui_lblBufferSize.Name = "ui_lblBufferSize";
            this.ui_lblBufferSize.Size = new System.Drawing.Size(81, 17);
            this.ui_lblBufferSize.TabIndex = 0;
            this.ui_lblBufferSize.Text = "Buffer Size:";
            // 
            // ui_softwareChannel
            // 
            this.ui_softwareChannel.Location = new System.Drawing.Point(95, 108);
            this.ui_softwareChannel.Name = "ui_softwareChannel";
            this.ui_softwareChannel.Size = new System.Drawing.Size(230, 19);
            this.ui_softwareChannel.TabIndex = 23;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(11, 108);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(88, 17);
            this.label1.TabIndex = 22;
            this.label1.Text = "Software Ch:";
            // 
            // ui_txtSignalColor
            // 
            this.ui_txtSignalColor.BackColor = System.Drawing.SystemColors.Control;
            this.ui_txtSignalColor.Enabled = false;
            this.ui_txtSignalColor.Location = new System.Drawing.Point(114, 117);
            this.ui_txtSignalColor.Multiline = true;
            this.ui_txtSignalColor.Name = "ui_txtSignalColor";
            this.ui_txtSignalColor.ReadOnly = true;
            this.ui_txtSignalColor.Size = new System.Drawing.Size(24, 21);
            this.ui_txtSignalColor.TabIndex = 21;
            // 
            // btnColor
            // 
            this.btnColor.Location = new System.Drawing.Point(11, 115);
            this.btnColor.Name = "btnColor";
            this.btnColor.Size = new System.Drawing.Size(90, 26);
            this.btnColor.TabIndex = 20;
            this.btnColor.Text = "Signal Color";
            this.btnColor.UseVisualStyleBackColor = true;
            this.btnColor.Click += new System.EventHandler(this.btnColor_Click_1);
            // 
            // dataSignalSettingsCtrl1
            // 
            this.dataSignalSettingsCtrl1.Location = new System.Drawing.Point(7, 197);
            this.dataSignalSettingsCtrl1.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.dataSignalSettingsCtrl1.Name = "dataSignalSettingsCtrl1";
            this.dataSignalSettingsCtrl1.Size = new System.Drawing.Size(323, 37);
            this.dataSignalSettingsCtrl1.TabIndex = 13;
            this.dataSignalSettingsCtrl1.TimeToLive = 1000;
            this.dataSignalSettingsCtrl1.Load += new System.EventHandler(this.dataSignalSettingsCtrl1_Load);
            // 
            // DataSignalConfForm
            // 
            this.AcceptButton = this.Okbutton;
            this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
            this.CancelButton = this.CancelbuttonData;
            this.ClientSize = new System.Drawing.Size(913, 496);
            this.Controls.Add(this.helpbutton);
            this.Controls.Add(this.SignalSettingsgroupBox);
            this.Controls.Add(this.CancelbuttonData);
            this.Controls.Add(this.Okbutton);
            this.Controls.Add(this.SignalsgroupBox);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DataSignalConfForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Configure Signals";
            this.SignalsgroupBox.ResumeLayout(false);
            this.SignalSettingsgroupBox.ResumeLayout(false);
            this.SignalSettingsgroupBox.PerformLayout();
            this.ui_sgnGraphBox.ResumeLayout(false);
            this.ui_sgnGraphBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ui_txtBufferSize)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion Designer generated code
    }
}
