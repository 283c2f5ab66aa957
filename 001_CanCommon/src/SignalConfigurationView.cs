/*
 * Provides a modal dialog for editing a list of CAN database signals, with its layout chosen by
 * the source view: graph, data or send table. On every layout pass it pulls a working list and the
 * channel names from the parent through delegates. It shows the signals in an owner-drawn, sorted
 * list view and mirrors the current selection in a detail panel. Validating handlers, buttons and
 * the color dialog write their edits straight into the signals of the working list. Adding,
 * copying and deleting change that list and keep a stack of free palette colors in step with it.
 * On OK, new DBCSignal objects built from the working list go back through UpdateParentSignalList,
 * and the chosen legend index is stored.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;

using CANLib;
using ConfigurationXMLParser;
using System.Collections.Concurrent;
using System.Threading.Tasks;

namespace CanCommon
{
    /// <summary>
    /// Callers must assign GetSignalListFromParent and GetAvailableChannelsFromParent before the
    /// form is first laid out, and UpdateParentSignalList before OK is clicked. The handlers invoke
    /// these delegates without null checks.
    /// </summary>
    public class SignalConfigurationView : Form
    {
        /// <summary>
        /// Supplies the channel names that the add-signal dialog receives.
        /// </summary>
        public delegate string[] GetAvailableChannelsDelegate();
        /// <summary>
        /// Supplies the signals to edit. The layout handler copies the returned list into a new
        /// List, so adding or removing entries does not touch the parent's list, but the signal
        /// objects in it are the same instances.
        /// </summary>
        public delegate List<DBCSignal> GetSignalListDelegate();
        /// <summary>
        /// Receives the rebuilt signal list when OK is clicked.
        /// </summary>
        public delegate void UpdateParenSignalListDelegate(List<DBCSignal> modifiedSignalList);

        /// <summary>
        /// Decides which settings group, list columns, copy button caption, help topic and
        /// short-name box the form uses; see ConfigureUiBasedOnSourceView.
        /// </summary>
        public enum SourceView
        {
            GraphView = 0,
            DataView = 1,
            SendTable = 2
        }

        public GetSignalListDelegate GetSignalListFromParent;
        public GetAvailableChannelsDelegate GetAvailableChannelsFromParent;
        public UpdateParenSignalListDelegate UpdateParentSignalList;

        /// <summary>
        /// Raised by the copy button with a new empty list. Whatever that list holds after the
        /// handlers return is treated as the set of signals to copy in.
        /// </summary>
        public event CopySignalsDataDelegate CopySignalsEvent;

        /// <summary>
        /// Upper bound on the list size, checked while copying signals. It is also the denominator
        /// in the group box title, e.g. "Configured Signals  -  12 / 35".
        /// </summary>
        public static int MAX_SIGNAL_COUNT = 35;
        /// <summary>
        /// Magnitude limit for the y-axis bounds: the Validating handlers reject a minimum below
        /// -1E13 or a maximum above 1E13.
        /// </summary>
        public static double MIN_MAX_BORDER_VALUE = 1E13;

        /// <summary>
        /// Zero-based index of the Color column, the fifth header added in InitializeComponent. In
        /// data view that header is removed, so the index does not exist there.
        /// </summary>
        private const int LEGEND_COLOR_HEADER_COLUMN_INDEX = 4;

        /// <summary>
        /// Indicates which item of the ListView is selected when the SignalConfigurationManager is instantiated. 
        /// Defaults to 0 and is updated when OK is clicked
        /// </summary>
        public int SelectedItemInLegend = 0;

        /// <summary>
        /// Shown on the color button and preloaded into the color dialog when the selected signals
        /// do not share one color.
        /// </summary>
        private readonly Color MULTIPLE_SELECTED_ITEMS_DEFAULT_COLOR = Color.White;

        /// <summary>
        /// Both fonts are set in the constructor from the signal name label's font. FONT_ITALICS is
        /// built with FontStyle.Bold and is used for the placeholder text shown when several
        /// signals are selected.
        /// </summary>
        private Font FONT_DEFAULT;
        private Font FONT_ITALICS;

        /// <summary>
        /// Fixed at construction. Later read to decide whether colors are assigned on copy,
        /// returned on delete, and whether the palette is built at all.
        /// </summary>
        private SourceView _currentSourceView;

        /// <summary>
        /// Help topic opened both by the Help button and by F1.
        /// </summary>
        private string _helpFilePath;
        /// <summary>
        /// Points at ui_nameTextBox in data view or at ui_legendNameTextBox in graph view. The
        /// shared Validating handler reads the name from this box, whichever of the two raised the
        /// event.
        /// </summary>
        private TextBox _shortNameTextBox;

        /// <summary>
        /// Working list that every handler edits. It is assigned only in the layout handler, so it
        /// is null until the form's first layout.
        /// </summary>
        private List<DBCSignal> _signalListToEdit;
        private string[] _availableChannels;

        /// <summary>
        /// Threshold used while copying signals: once the list reaches this many entries, further
        /// copied signals get their single-graph y-axis turned off.
        /// </summary>
        public static int NUMBER_OF_Y_AXIS_IN_SINGLE_VIEW = 8;

        /// <summary>
        /// Palette colors not yet used by any signal. AddColorToSignal pops from it and deletion
        /// pushes back onto it. The add dialog receives this same stack instance.
        /// </summary>
        private Stack<Color> _signalColorStack;
        /// <summary>
        /// Fixed palette. It stays empty outside graph view, so deleting a signal there never
        /// returns a color.
        /// </summary>
        private List<Color> _signalColorList;
        /// <summary>
        /// Seeded with 1, so the fallback colors follow the same sequence in every new form. The
        /// add dialog receives this same instance.
        /// </summary>
        private Random _random;

        #region Constructors

        /// <summary>
        /// Constructor for the SignalConfigurationManager class.
        /// This constructor is used if the user is to select signal data from the data view
        /// </summary>
        /// <param name="sourceView"></param>
        public SignalConfigurationView(SourceView sourceView)
        {
            // InitializeComponent must run first because the next call changes controls that it
            // creates.
            InitializeComponent();

            ConfigureUiBasedOnSourceView(sourceView);
            _currentSourceView = sourceView;


            _signalColorStack = new Stack<Color>();
            _signalColorList = new List<Color>();
            _random = new Random(1);

            FONT_DEFAULT = (Font)ui_signalNameLabel.Font.Clone();
            FONT_ITALICS = new Font(ui_signalNameLabel.Font.FontFamily, ui_signalNameLabel.Font.Size, FontStyle.Bold);

            // The color dialog shared by the color button and by clicks on the Color cell.
            ui_signalColorSelectionView = new ColorDialog();
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Update the UI based on whether the user is viewing data alone or graphing it
        /// </summary>
        /// <param name="sourceView"></param>
        private void ConfigureUiBasedOnSourceView(SourceView sourceView)
        {
            // Data view hides the graph settings and removes the Color column, so the custom color
            // drawing and the cell click never reach column 4. For SendTable neither branch runs:
            // both settings groups stay visible, the copy button keeps its designer caption, and
            // _helpFilePath and _shortNameTextBox remain null.
            if (sourceView == SourceView.DataView)
            {
                ui_copySignalFromButton.Text = "Add from graph...";
                ui_signalGraphSettingsGroupBox.Visible = false;

                _helpFilePath = "Data_Window_Configure_Signals.htm";
                _shortNameTextBox = ui_nameTextBox;

                ui_configuredSignalsListView.Columns.Remove(ui_colorHeader);
            }
            else if (sourceView == SourceView.GraphView)
            {
                ui_copySignalFromButton.Text = "Add from data...";
                ui_signalDataSettingsGroupBox.Visible = false;

                _helpFilePath = "Graph.htm#confSignals";
                _shortNameTextBox = ui_legendNameTextBox;
            }
        }

        /// <summary>
        /// Set up number of signal colors and add them to the color stack
        /// </summary>
        private void PopulateSignalColorListAndStack()
        {
            // Eighteen palette colors, rebuilt on every call.
            _signalColorList = new List<Color>()
            {
                Color.DarkSlateGray, ColorTranslator.FromHtml("#99aa00"), ColorTranslator.FromHtml("#900000"),
                ColorTranslator.FromHtml("#5a5a5a"), Color.DarkCyan, Color.Olive,
                ColorTranslator.FromHtml("#993300"), Color.DarkMagenta, ColorTranslator.FromHtml("#339966"),
                ColorTranslator.FromHtml("#993366"), ColorTranslator.FromHtml("#ff6600"), ColorTranslator.FromHtml("#000000"),
                ColorTranslator.FromHtml("#008080"), ColorTranslator.FromHtml("#000080"), ColorTranslator.FromHtml("#800000"),
                ColorTranslator.FromHtml("#008000"), ColorTranslator.FromHtml("#808000"), ColorTranslator.FromHtml("#800080")
            };


            // Starts from the full palette and drops each color already used by a signal in the
            // working list. Removing a color that is not in the palette does nothing.
            List<Color> colorsNotInUse = new List<Color>(_signalColorList);
            foreach (DBCSignal signal in _signalListToEdit)
            {
                colorsNotInUse.Remove(signal.SignalColor);
            }

            // The stack is rebuilt from scratch. Colors are pushed in palette order, so the last
            // unused palette entry is the first one popped.
            _signalColorStack.Clear();
            foreach (Color colorNotInUse in colorsNotInUse)
            {
                _signalColorStack.Push(colorNotInUse);
            }
        }

        /// <summary>
        /// Update the UI based on the edited signal list
        /// </summary>
        private void UpdateUi()
        {
            // The list is rebuilt first so the detail panel reads the new items. The rebuilt items
            // start unselected, so the panel normally ends in its no-selection state.
            UpdateUiSignalListView();
            UpdateUiSignalInformation();
        }


        /// <summary>
        /// Update the UI signal information based on the signal selected by the user
        /// </summary>
        private void UpdateUiSignalInformation()
        {
            // Selection count decides which of the three panel states below applies. The group box
            // title changes only when its text actually differs.
            int selection_count = ui_configuredSignalsListView.SelectedItems.Count;
            List<DBCSignal>  selectedSignals = GetSelectedSignals(ui_configuredSignalsListView.SelectedItems);

            string configuredSignalsString = "Configured Signals  -  " + ui_configuredSignalsListView.Items.Count + " / " + MAX_SIGNAL_COUNT;
            if (ui_configuredSignalsGroupBox.Text != configuredSignalsString)
                ui_configuredSignalsGroupBox.Text = configuredSignalsString;

            //apply the UI update to the selected signals
            switch (selection_count)
            {
                // No selection: every field is cleared and every editor disabled. The validity box
                // resets to 1000, which lies inside its designer range of 0 to 1,000,000.
                case 0: 
                    ui_signalNameValue.Text = "";
                    ui_messageNameValue.Text = "";
                    ui_databaseNameValue.Text = "";
                    ui_sourceNodeNameValue.Text = "";
                    ui_messageIdentifierValue.Text = "";
                    ui_channelValue.Text = "";

                    ui_legendNameTextBox.Text = "";
                    ui_legendNameTextBox.Enabled = false;

                    ui_signalColorButton.BackColor = Color.LightGray;
                    ui_signalColorButton.Enabled = false;

                    ui_signalVisibleSingleGraphCheckBox.Checked = false;
                    ui_signalVisibleSingleGraphCheckBox.Enabled = false;

                    ui_signalVisibleMultipleGraphCheckBox.Checked = false;
                    ui_signalVisibleMultipleGraphCheckBox.Enabled = false;

                    ui_minimumValueTextBox.Text = "";
                    ui_minimumValueTextBox.Enabled = false;

                    ui_MinMaxValueButton.Enabled = false;

                    ui_maximumValueTextBox.Text = "";
                    ui_maximumValueTextBox.Enabled = false;

                    ui_yAxisEnabledSingleGraphCheckBox.Checked = false;
                    ui_yAxisEnabledSingleGraphCheckBox.Enabled = false;

                    ui_yAxisDragZoomCheckBox.Checked = false;
                    ui_yAxisDragZoomCheckBox.Enabled = false;

                    ui_nameTextBox.Text = "";
                    ui_nameTextBox.Enabled = false;

                    ui_dataValidityTimeUpDown.Value = 1000;
                    ui_dataValidityTimeUpDown.Enabled = false;

                    break;
                case 1: 
                    // Exactly one selection: every stored value is shown and every editor enabled.
                    // The identifier is shown in decimal and hex, e.g. 291 / 0x123.
                    DBCSignal singleSignal = selectedSignals[0];

                    ui_signalNameValue.Text = singleSignal.SignalName;
                    ui_signalNameValue.Font = FONT_DEFAULT;

                    ui_messageNameValue.Text = singleSignal.MessageName;
                    ui_messageNameValue.Font = FONT_DEFAULT;

                    ui_databaseNameValue.Text = singleSignal.DatabaseName;
                    ui_databaseNameValue.Font = FONT_DEFAULT;

                    ui_sourceNodeNameValue.Text = singleSignal.SourceNode;

                    ui_messageIdentifierValue.Text = singleSignal.MessageCanIdentifier + " / 0x" + singleSignal.MessageCanIdentifier.ToString("X");

                    ui_channelValue.Text = singleSignal.SoftwareChannel.ToString();

                    ui_legendNameTextBox.Text = singleSignal.SignalShortName;
                    ui_legendNameTextBox.Enabled = true;

                    ui_signalColorButton.BackColor = singleSignal.SignalColor;
                    ui_signalColorButton.Enabled = true;

                    ui_signalVisibleSingleGraphCheckBox.Checked = singleSignal.VisibleInSingleGraphView;
                    ui_signalVisibleSingleGraphCheckBox.Enabled = true;

                    ui_signalVisibleMultipleGraphCheckBox.Checked = singleSignal.VisibleInMultiGraphView;
                    ui_signalVisibleMultipleGraphCheckBox.Enabled = true;

                    ui_minimumValueTextBox.Enabled = true;

                    // The database button is enabled only when this signal's database min and max
                    // pass ui_MinMaxValueButton_Validation.
                    ui_MinMaxValueButton.Enabled = ui_MinMaxValueButton_Validation();
                    
                    ui_minimumValueTextBox.Text = singleSignal.YAxisMinimumValue.ToString();

                    ui_maximumValueTextBox.Text = singleSignal.YAxisMaximumValue.ToString();
                    ui_maximumValueTextBox.Enabled = true;

                    ui_yAxisEnabledSingleGraphCheckBox.Checked = singleSignal.YAxisEnabledSingleGraphView;
                    ui_yAxisEnabledSingleGraphCheckBox.Enabled = true;

                    ui_yAxisDragZoomCheckBox.Checked = singleSignal.YAxisDragZoomEnabled;
                    ui_yAxisDragZoomCheckBox.Enabled = true;

                    ui_nameTextBox.Text = singleSignal.SignalShortName;
                    ui_nameTextBox.Enabled = true;

                    ui_dataValidityTimeUpDown.Value = singleSignal.DataValidityTime;
                    ui_dataValidityTimeUpDown.Enabled = true;

                    break;
                // Two or more selected: the identity fields show placeholder text and both name
                // boxes are disabled, since a name belongs to one signal. Each shared setting
                // shows the common value or its helper's "differs" result.
                default: 
                    ui_signalNameValue.Text = "Editing";
                    ui_signalNameValue.Font = FONT_ITALICS;

                    ui_messageNameValue.Text = "Multiple";
                    ui_messageNameValue.Font = FONT_ITALICS;

                    ui_databaseNameValue.Text = "Signals...";
                    ui_databaseNameValue.Font = FONT_ITALICS;

                    ui_sourceNodeNameValue.Text = "";

                    ui_messageIdentifierValue.Text = "";

                    ui_channelValue.Text = "";

                    ui_legendNameTextBox.Text = "";
                    ui_legendNameTextBox.Enabled = false;

                    ui_signalColorButton.BackColor = GetCommonSignalColor(selectedSignals);
                    ui_signalColorButton.Enabled = true;

                    ui_signalVisibleSingleGraphCheckBox.Checked = GetCommonVisibleSingleGraphStatus(selectedSignals);
                    ui_signalVisibleSingleGraphCheckBox.Enabled = true;

                    ui_signalVisibleMultipleGraphCheckBox.Checked = GetCommonVisibleMultipleGraphStatus(selectedSignals);
                    ui_signalVisibleMultipleGraphCheckBox.Enabled = true;

                    ui_minimumValueTextBox.Text = GetCommonMinimumValue(selectedSignals);
                    ui_minimumValueTextBox.Enabled = true;

                    ui_MinMaxValueButton.Enabled = false;

                    ui_maximumValueTextBox.Text = GetCommonMaximumValue(selectedSignals);
                    ui_maximumValueTextBox.Enabled = true;

                    ui_yAxisEnabledSingleGraphCheckBox.Checked = GetCommonYAxisEnabledSingleGraphStatus(selectedSignals);
                    ui_yAxisEnabledSingleGraphCheckBox.Enabled = true;

                    ui_yAxisDragZoomCheckBox.Checked = GetCommonyYAxisDragZoomGraphStatus(selectedSignals);
                    ui_yAxisDragZoomCheckBox.Enabled = true;

                    ui_nameTextBox.Text = "";
                    ui_nameTextBox.Enabled = false;

                    // A return of -1 means the selected signals have different validity times. In
                    // that case the box's text is blanked instead of setting a Value.
                    int dataValidityCommon = GetCommonDataValidityTimeValue(selectedSignals);
                    if (dataValidityCommon == -1)
                    {
                        ui_dataValidityTimeUpDown.Text = "";
                    }
                    else 
                    {
                        ui_dataValidityTimeUpDown.Value = dataValidityCommon; 
                    }
                    ui_dataValidityTimeUpDown.Enabled = true;
                    break;
            }

        }

        /// <summary>
        /// Adds one ExtendedLVItem per working signal in list order. The view's ascending sort, not
        /// the list order, decides the display order and the item indices.
        /// </summary>
        private void UpdateUiSignalListView()
        {
            ui_configuredSignalsListView.Items.Clear();

            foreach (DBCSignal signal in _signalListToEdit)
            {
                ui_configuredSignalsListView.Items.Add(new ExtendedLVItem(signal));
            }
        }

        /// <summary>
        /// Maps selected items back to working-list signals by comparing each item's
        /// SignalReference with ==. Results follow selection order, and an item whose signal is no
        /// longer in the list contributes nothing. The cost is selection count times list length.
        /// </summary>
        private List<DBCSignal> GetSelectedSignals(ListView.SelectedListViewItemCollection selectedSignalListViewItems)
        {
            List<DBCSignal> selectedSignals = new List<DBCSignal>();
            foreach (ExtendedLVItem selectedItem in selectedSignalListViewItems)
            {
                foreach (DBCSignal signal in _signalListToEdit)
                {
                    if (signal == selectedItem.SignalReference)
                    {
                        selectedSignals.Add(signal);
                    }
                }
            }
            return selectedSignals;
        }

        /// <summary>
        /// Get the color common to all selected signals. If none common, return 
        /// the default color to represent this.
        /// </summary>
        /// <param name="selectedSignals"></param>
        /// <returns></returns>
        private Color GetCommonSignalColor(List<DBCSignal> selectedSignals)
        {
            // Like the other GetCommon helpers, this reads element 0, so it needs at least one
            // signal; the panel calls it only with two or more. Returns White as soon as any color
            // differs from the first.
            Color common_color = selectedSignals[0].SignalColor;
            foreach (DBCSignal signal in selectedSignals)
            {
                if (signal.SignalColor != common_color)
                {
                    return MULTIPLE_SELECTED_ITEMS_DEFAULT_COLOR;
                }
            }
            return common_color;
        }

        /// <summary>
        /// Get the single graph view visibility for all selected signals. Implied
        /// that is these values are different, the single graph view checkbox will
        /// be unchecked.
        /// </summary>
        /// <param name="selectedSignals"></param>
        /// <returns></returns>
        private bool GetCommonVisibleSingleGraphStatus(List<DBCSignal> selectedSignals)
        {
            // Returns false both when all signals are hidden and when they differ, so the checkbox
            // never shows a mixed state. For example, true, true, false gives false.
            bool common_visibility = selectedSignals[0].VisibleInSingleGraphView;
            foreach (DBCSignal signal in selectedSignals)
            {
                if (signal.VisibleInSingleGraphView != common_visibility)
                {
                    return false;
                }
            }
            return common_visibility;
        }

        /// <summary>
        /// Get the multiple graph view visibility for all selected signals. Implied
        /// that if these values are different, the multiple graph view checkbox will 
        /// be unchecked.
        /// </summary>
        /// <param name="selectedSignals"></param>
        /// <returns></returns>
        private bool GetCommonVisibleMultipleGraphStatus(List<DBCSignal> selectedSignals)
        {
            bool common_visibility = selectedSignals[0].VisibleInMultiGraphView;
            foreach (DBCSignal signal in selectedSignals)
            {
                if (signal.VisibleInMultiGraphView != common_visibility)
                {
                    return false;
                }
            }
            return common_visibility;
        }

        /// <summary>
        /// Returns an empty string when any minimum differs. For example, 0, 0, -5 gives "", and 0,
        /// 0 gives "0".
        /// </summary>
        private String GetCommonMinimumValue(List<DBCSignal> selectedSignals)
        {
            double common_y_min = selectedSignals[0].YAxisMinimumValue;
            foreach (DBCSignal signal in selectedSignals)
            {
                if (signal.YAxisMinimumValue != common_y_min)
                {
                    return "";
                }
            }
            return common_y_min.ToString();
        }

        /// <summary>
        /// Same pattern for the maximum: an empty string when any differs, otherwise the shared
        /// value as text.
        /// </summary>
        private String GetCommonMaximumValue(List<DBCSignal> selectedSignals)
        {
            double common_y_max = selectedSignals[0].YAxisMaximumValue;
            foreach (DBCSignal signal in selectedSignals)
            {
                if (signal.YAxisMaximumValue != common_y_max)
                {
                    return "";
                }
            }
            return common_y_max.ToString();
        }

        /// <summary>
        /// Get the enabled boolean value for all selected signals. Implied that 
        /// if these values are different, the checkbox will be unchecked.
        /// </summary>
        /// <param name="selectedSignals"></param>
        /// <returns></returns>
        private bool GetCommonYAxisEnabledSingleGraphStatus(List<DBCSignal> selectedSignals)
        {
            // Same all-or-false rule as the visibility helpers, applied to the single-graph y-axis
            // flag.
            bool common_enabled_setting = selectedSignals[0].YAxisEnabledSingleGraphView;
            foreach (DBCSignal signal in selectedSignals)
            {
                if (signal.YAxisEnabledSingleGraphView != common_enabled_setting)
                {
                    return false;
                }
            }
            return common_enabled_setting;
        }

        /// <summary>
        /// Get the drag and zoom enabled status for all selected signals. Implied that 
        /// if these values are different, the checkbox will be unchecked.
        /// </summary>
        /// <param name="selectedSignals"></param>
        /// <returns></returns>
        private bool GetCommonyYAxisDragZoomGraphStatus(List<DBCSignal> selectedSignals)
        {
            // Same all-or-false rule, applied to y-axis drag and zoom.
            bool common_enabled_setting = selectedSignals[0].YAxisDragZoomEnabled;
            foreach (DBCSignal signal in selectedSignals)
            {
                if (signal.YAxisDragZoomEnabled != common_enabled_setting)
                {
                    return false;
                }
            }
            return common_enabled_setting;
        }

        /// <summary>
        /// Same pattern as the other helpers, with ValueFormats.Empty as the "differs" result.
        /// </summary>
        private ValueFormats GetCommonDisplayType(List<DBCSignal> selectedSignals)
        {
            // ValueFormats.Empty stands for differing formats.
            ValueFormats common_display_type = selectedSignals[0].ValueFormat;
            foreach (DBCSignal signal in selectedSignals)
            {
                if (signal.ValueFormat != common_display_type)
                {
                    return ValueFormats.Empty;
                }
            }
            return common_display_type;
        }

        /// <summary>
        /// Returns -1 as soon as any validity time differs from the first signal's value.
        /// </summary>
        private int GetCommonDataValidityTimeValue(List<DBCSignal> selectedSignals)
        {
            int common_data_validity_time = selectedSignals[0].DataValidityTime;
            foreach (DBCSignal signal in selectedSignals)
            {
                if (signal.DataValidityTime != common_data_validity_time)
                {
                    return -1;
                }
            }
            return common_data_validity_time;
        }


        /// <summary>
        /// Assign a color to the current signal
        /// </summary>
        /// <param name="signal"></param>
        void AddColorToSignal(DBCSignal signal)
        {
            # region assign color
            // Pops a free palette color while any are left. Otherwise each channel is drawn from 0
            // to 129 (the upper bound of Next is exclusive), which keeps fallback colors dark.
            // Fallback colors are not in the palette, so deleting their signals never puts them on
            // the stack.
            if (_signalColorStack.Count > 0)
            {
                signal.SignalColor = _signalColorStack.Pop();
            }
            else
            {
                signal.SignalColor = Color.FromArgb(_random.Next(0, 130), _random.Next(0, 130), _random.Next(0, 130));
            }
            #endregion
        }

        /// <summary>
        /// Draws column header text 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ui_configuredSignalsListView_DrawColumnHeader(object sender, DrawListViewColumnHeaderEventArgs e)
        {
            // Headers and whole items use default drawing; only subitems are custom drawn.
            e.DrawDefault = true;
        }

        /// <summary>
        /// Draws column text backgrounds
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ui_configuredSignalsListView_DrawItem(object sender, DrawListViewItemEventArgs e)
        {
            e.DrawDefault = true;           //makes sure we keep drawing that default way
        }

        /// <summary>
        /// Draws column text and column bounding box
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ui_configuredSignalsListView_DrawSubItem(object sender, DrawListViewSubItemEventArgs e)
        {
            //draw signal text
            e.DrawBackground();

            // Selected rows: the cell is filled with the highlight color and the text is drawn 10
            // pixels in from the left in FONT_DEFAULT. Other rows use default text drawing, with
            // an ellipsis for text that does not fit.
            if (e.Item.Selected)
            {           //notice the Graphics object is a member of DrawListViewSubItemEventArgs
                e.Graphics.FillRectangle(SystemBrushes.Highlight, e.Bounds);
                e.Graphics.DrawString(e.SubItem.Text, FONT_DEFAULT, SystemBrushes.HighlightText, e.SubItem.Bounds.X + 10, e.SubItem.Bounds.Y);
            }
            else
            {
                e.DrawText(TextFormatFlags.EndEllipsis | TextFormatFlags.VerticalCenter);
            }

            // draw color box
            if (e.ColumnIndex == LEGEND_COLOR_HEADER_COLUMN_INDEX)
            {
                // The Color cell is filled after the text step, so the signal's color covers
                // whatever was drawn there.
                SolidBrush b = new SolidBrush(((ExtendedLVItem)e.Item).SignalReference.SignalColor);
                e.Graphics.FillRectangle(b, e.Bounds);
            }
        }
        #endregion

        #region Event Handlers

        private void SignalConfigurationView_Layout(object sender, LayoutEventArgs e)
        {
            // Runs on every Layout event, not once. Each pass replaces the working list with a
            // fresh copy from the parent, re-reads the channels, rebuilds the color stack and
            // selects SelectedItemInLegend again.
            _signalListToEdit = new List<DBCSignal>(GetSignalListFromParent());
            _availableChannels = GetAvailableChannelsFromParent();

            // Only graph view uses colors. Other views get an empty stack and an empty palette.
            if (_currentSourceView == SourceView.GraphView)
            {
                PopulateSignalColorListAndStack();
            }
            else
            {
                _signalColorStack = new Stack<Color>();
                _signalColorList = new List<Color>();
            }

            UpdateUi();

            // An empty list has nothing to select. Otherwise SelectedItemInLegend must be a valid
            // index into the list view items, or the indexer throws.
            if (_signalListToEdit.Count <= 0)
            {
                return;
            }

            ui_configuredSignalsListView.SelectedItems.Clear();
            // Selecting an item raises SelectedIndexChanged, which fills the detail panel.
            ui_configuredSignalsListView.Items[SelectedItemInLegend].Selected = true;
        }

        /// <summary>
        /// Update the signal information when the selection changes.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ui_configuredSignalsListView_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Every selection change redraws the panel from the stored signal values.
            UpdateUiSignalInformation();
        }

        /// <summary>
        /// Update and propagate a new set of modified signals back upon clicking OK
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ui_okButton_Click(object sender, EventArgs e)
        {
            #region save selection index
            // Builds a new DBCSignal from each working signal, so the parent receives objects
            // separate from the ones this form edited.
            List<DBCSignal> newSignalConfiguration = new List<DBCSignal>();
            foreach (DBCSignal signal in _signalListToEdit)
            {
                newSignalConfiguration.Add(new DBCSignal(signal));
            }

            bool signalsInConfigListView = newSignalConfiguration.Count > 0;
            bool selectedItemsInConfigListView = ui_configuredSignalsListView.SelectedItems.Count > 0;
            if (signalsInConfigListView)
            {
                // Keeps the index of the first selected item. With nothing selected, the earlier
                // value is clamped to the last index; for example, 6 with three signals becomes 2.
                // With an empty list the value is left unchanged.
                SelectedItemInLegend = selectedItemsInConfigListView ? ui_configuredSignalsListView.SelectedItems[0].Index : Math.Min(SelectedItemInLegend, newSignalConfiguration.Count - 1);
            }
            #endregion

            // The parent receives the new list before the form closes. The OK button's
            // DialogResult is also set to OK in the designer.
            UpdateParentSignalList(newSignalConfiguration);

            Close();
        }

        /// <summary>
        /// close form upon clicked close button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void e_cancelButton_Click(object sender, EventArgs e)
        {
            // Closes without calling UpdateParentSignalList.
            Close();
        }

        /// <summary>
        /// Click Help button, link to correct html
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void e_helpButton_Click(object sender, EventArgs e)
        {
            // Opens the topic from a help file path relative to the current directory. In send
            // table view the topic is null.
            Help.ShowHelp(this, "Documentation\\CanTraceHelp.chm", HelpNavigator.Topic, _helpFilePath);
        }

        /// <summary>
        /// initialize an interface for choosing the signals from the network Database
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ui_addSignalButton_Click(object sender, EventArgs e)
        {
            // The working list, the color stack and the Random instance are passed as references,
            // so any change the dialog makes to them is visible here. UpdateParentUi lets the
            // dialog refresh this form.
            SignalDialog = new AddSignalDBCForm(_availableChannels, _signalListToEdit, _signalColorStack, _random, null, false, true, _currentSourceView);
            SignalDialog.UpdateParentUi = UpdateUi;
            // Opens the dialog 100 pixels below and to the right of this form's corner and blocks
            // until it closes.
            SignalDialog.Location = new Point(Location.X + 100, Location.Y + 100);
            SignalDialog.ShowDialog(this);
            SignalDialog.ASSDBCLICKED = false;
        }

        /// <summary>
        /// Copy selected target data signal from graph window to the data window
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ui_copySignalFromButton_Click(object sender, EventArgs e)
        {
            // newSignalCounter counts the signals actually added. setYMinMaxToFalseCounter holds
            // the list size before copying starts.
            bool copyToDuplicateFound = false;
            int newSignalCounter = 0;
            int setYMinMaxToFalseCounter = _signalListToEdit.Count;
            List<DBCSignal> sourceSignalList = new List<DBCSignal>();

            // Called without a null check. The handlers are handed the empty list created above.
            CopySignalsEvent(sourceSignalList);

            if (sourceSignalList != null && sourceSignalList.Count > 0)
            {
                foreach (DBCSignal signalToCopy in sourceSignalList)
                {
                    copyToDuplicateFound = false;

                    //set all YAxisEnable to false after the eighth signal got selected (1 default + SIGNALS_PER_LEGEND_PAGE - 1) (data window)
                    if (sourceSignalList.Count + setYMinMaxToFalseCounter >= NUMBER_OF_Y_AXIS_IN_SINGLE_VIEW
                        && setYMinMaxToFalseCounter + newSignalCounter >= NUMBER_OF_Y_AXIS_IN_SINGLE_VIEW)
                    {
                        // Raises the counter to the threshold once the existing count plus the
                        // signals added so far reaches 8. For example, with 5 existing and 4 to
                        // copy, the fourth pass sees 5+3=8, so that signal is added with its
                        // single-graph y-axis off, as are any after it. The first test skips this
                        // only when the whole copy stays below 8.
                        newSignalCounter = NUMBER_OF_Y_AXIS_IN_SINGLE_VIEW;
                    }

                    // limitation of setting the maximum of selected signals
                    if (_signalListToEdit.Count >= MAX_SIGNAL_COUNT)
                    {
                        // Checked before each source signal, so copying stops at 35 entries. The
                        // message appears once and the remaining source signals are dropped.
                        MessageBox.Show(string.Format("Maximum count [{0}] of signals reached", MAX_SIGNAL_COUNT), "Error in adding signals",
                                        MessageBoxButtons.OK, MessageBoxIcon.Asterisk,
                                        MessageBoxDefaultButton.Button1,
                                        (MessageBoxOptions)0);
                        break;
                    }

                    // check if signal is already selected
                    foreach (DBCSignal signal in _signalListToEdit)
                    {
                        // Duplicates are matched by SignalUniqueIdentifier. They are skipped and
                        // do not raise newSignalCounter.
                        if (signalToCopy.SignalUniqueIdentifier.Equals(signal.SignalUniqueIdentifier))
                        {
                            copyToDuplicateFound = true;
                        }
                    }
                    if (!copyToDuplicateFound)
                    {
                        if (_currentSourceView == SourceView.GraphView)
                        {
                            // In graph view the copied signal gets a color from the stack, which
                            // replaces whatever color it carried.
                            AddColorToSignal(signalToCopy);
                        }

                        //set all YAxisEnable to false after the eighth signal got selected (1 default + SIGNALS_PER_LEGEND_PAGE - 1) (graph window)
                        if (newSignalCounter >= NUMBER_OF_Y_AXIS_IN_SINGLE_VIEW)
                        {
                            signalToCopy.YAxisEnabledSingleGraphView = false;
                        }

                        // The source signal object itself is added to the working list.
                        _signalListToEdit.Add(signalToCopy);
                        ++newSignalCounter;
                    }
                }
            }
            // The refresh rebuilds the list view, so the selection is cleared.
            UpdateUi();
        }

        /// <summary>
        /// deletes selected signal in editing while not changing anything about the signals themselves
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ui_deleteSignalButton_Click(object sender, EventArgs e)
        {
            // With nothing selected, the delete button does nothing.
            if (ui_configuredSignalsListView.SelectedItems.Count == 0)
            {
                return;
            }

            // Each selected item is removed from the view and its first matching signal from the
            // list. In graph view, a palette color goes back on the stack for reuse; fallback
            // colors are dropped.
            foreach (ExtendedLVItem deleteItem in ui_configuredSignalsListView.SelectedItems)
            {
                ui_configuredSignalsListView.Items.Remove(deleteItem);
                foreach (DBCSignal signal in _signalListToEdit)
                {
                    if (signal == deleteItem.SignalReference)
                    {
                        _signalListToEdit.Remove(signal);

                        if (_currentSourceView == SourceView.GraphView && _signalColorList.Contains(signal.SignalColor))
                        {
                            _signalColorStack.Push(signal.SignalColor);
                        }
                        break;
                    }
                }
                // The panel is refreshed after each removed item, not once at the end.
                UpdateUiSignalInformation();
            }
        }

        /// <summary>
        /// deletes all signals in editing while not changing anything about the signals themselves
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ui_deleteAllSignalsButton_Click(object sender, EventArgs e)
        {
            // Clears both the view and the list, then refills the stack with the whole palette in
            // palette order. The next color popped is therefore the last palette entry. Outside
            // graph view the palette is empty, so the stack stays empty.
            ui_configuredSignalsListView.Items.Clear();
            _signalListToEdit.Clear();

            _signalColorStack.Clear();
            foreach (Color signalColor in _signalColorList)
            {
                _signalColorStack.Push(signalColor);
            }

            UpdateUiSignalInformation();
        }

        private void SignalConfigurationView_KeyDown(object sender, KeyEventArgs e)
        {
            // F1 reaches this handler even when a child control has focus, because KeyPreview is
            // on.
            if (e.KeyCode == Keys.F1)
            {
                Help.ShowHelp(this, "Documentation\\CanTraceHelp.chm", HelpNavigator.Topic, _helpFilePath);
            }
        }

        /// <summary>
        /// Eventhandler for setting YAxisMinimumValue and YAxisMaximumValue for a selected signal
        /// with database's Minimum and Maximum values
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ui_MinMaxValueButton_Click(object sender, EventArgs e)
        {
            // Acts only on a single selection. It copies dMinimum and dMaximum into both text
            // boxes and straight into the signal, without the range checks the Validating handlers
            // apply.
            List<DBCSignal> selectedSignals = GetSelectedSignals(ui_configuredSignalsListView.SelectedItems);
            if (selectedSignals.Count != 1)
            {
                return;
            }

            DBCSignal selectedSignal = selectedSignals[0];
            ui_minimumValueTextBox.Text = selectedSignal.dMinimum.ToString();
            selectedSignal.YAxisMinimumValue = selectedSignal.dMinimum;
            ui_maximumValueTextBox.Text = selectedSignal.dMaximum.ToString();
            selectedSignal.YAxisMaximumValue = selectedSignal.dMaximum;
        }

        /// <summary>
        /// Eventhandler for textbox validation (focus lost)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ui_shortNameTextBox_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // A name is written only for a single selection and non-empty text. Otherwise the
            // refresh puts the stored name back into the box, so a signal can never get an empty
            // short name here.
            List<DBCSignal> selectedSignals = GetSelectedSignals(ui_configuredSignalsListView.SelectedItems);
            if (selectedSignals.Count != 1)
            {
                UpdateUiSignalInformation();
                return;
            }
            if (_shortNameTextBox.Text == "")
            {
                UpdateUiSignalInformation();
                return;
            }
            selectedSignals[0].SignalShortName = _shortNameTextBox.Text;
        }

        /// <summary>
        /// Eventhandler for signalcolor button to set a new color for selected signal(s)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ui_signalColorButton_Click(object sender, EventArgs e)
        {
            // The dialog is prefilled with the single signal's color, or with White for several.
            // On OK, every selected signal and its list cell get the chosen color.
            List<DBCSignal> selectedSignals = GetSelectedSignals(ui_configuredSignalsListView.SelectedItems);
            if (selectedSignals.Count == 0)
            {
                UpdateUiSignalInformation();
                return;
            }

            if (selectedSignals.Count == 1)
                ui_signalColorSelectionView.Color = selectedSignals[0].SignalColor;
            else
                ui_signalColorSelectionView.Color = MULTIPLE_SELECTED_ITEMS_DEFAULT_COLOR;

            if (ui_signalColorSelectionView.ShowDialog() == DialogResult.OK)
            {
                foreach (DBCSignal signal in selectedSignals)
                {
                    signal.SignalColor = ui_signalColorSelectionView.Color;
                }
                foreach(ListViewItem item in ui_configuredSignalsListView.SelectedItems)
                {
                    // Sets the BackColor of the Color subitem for every selected row.
                    item.SubItems[LEGEND_COLOR_HEADER_COLUMN_INDEX].BackColor = ui_signalColorSelectionView.Color;
                }

                UpdateUiSignalInformation();
            }
        }

        /// <summary>
        /// Runs when focus leaves the checkbox. The checked state is written to every selected
        /// signal, overwriting differing values.
        /// </summary>
        private void ui_signalVisibleSingleGraphCheckBox_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            List<DBCSignal> selectedSignals = GetSelectedSignals(ui_configuredSignalsListView.SelectedItems);
            if (selectedSignals.Count == 0)
            {
                UpdateUiSignalInformation();
                return;
            }

            foreach (DBCSignal signal in selectedSignals)
            {
                signal.VisibleInSingleGraphView = (ui_signalVisibleSingleGraphCheckBox.CheckState == CheckState.Checked);
            }
        }

        /// <summary>
        /// Same rule as the single-graph box, applied to multi-graph visibility.
        /// </summary>
        private void ui_signalVisibleMultipleGraphCheckBox_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            List<DBCSignal> selectedSignals = GetSelectedSignals(ui_configuredSignalsListView.SelectedItems);
            if (selectedSignals.Count == 0)
            {
                UpdateUiSignalInformation();
                return;
            }

            foreach (DBCSignal signal in selectedSignals)
            {
                signal.VisibleInMultiGraphView = (ui_signalVisibleMultipleGraphCheckBox.CheckState == CheckState.Checked);
            }
        }

        /// <summary>
        /// Checks run in this order: the text parses, it is below the maximum box if that box
        /// parses, it is not below -1E13, then it is applied per signal. Blank text gives no red
        /// flash, and the refresh restores the shown value.
        /// </summary>
        private void ui_minimumValueTextBox_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            double maximum;
            List<DBCSignal> selectedSignals = GetSelectedSignals(ui_configuredSignalsListView.SelectedItems);
            if (selectedSignals.Count == 0)
            {
                UpdateUiSignalInformation();
                return;
            }

            // Validating Text knowing Text, not a number
            if (!Double.TryParse(ui_minimumValueTextBox.Text, out double minimum))
            {
                if (ui_minimumValueTextBox.Text != "") FlashRed(ui_minimumValueTextBox);
                UpdateUiSignalInformation();
                return;
            }
            // Validating Minimum Value is smaller than Maximum Value
            if (Double.TryParse(ui_maximumValueTextBox.Text, out maximum) && maximum <= minimum)
            {
                // Equal values also fail: minimum 5 with maximum 5 is rejected.
                FlashRed(ui_minimumValueTextBox);
                UpdateUiSignalInformation();
                return;
            }
            // Validating Minimum Value is in the range independent of whether its parsable or not
            if (minimum < -MIN_MAX_BORDER_VALUE)
            {
                FlashRed(ui_minimumValueTextBox);
                UpdateUiSignalInformation();
                return;
            }

            // Each signal is checked against its own maximum, since the maximum box may be blank
            // when the maxima differ. With maxima 10 and 3 and a new minimum of 5, the first
            // signal gets 5 and the second keeps its minimum, and the notice is shown.
            bool notification = false;
            foreach (DBCSignal signal in selectedSignals)
            {
                if (signal.YAxisMaximumValue > minimum)
                {
                    signal.YAxisMinimumValue = minimum;
                }
                else
                {
                    notification = true;
                }
            }

            if (notification)
            {
                ui_noticeLabel.Text = "Note: The minimum value couldn't be applied to all selected signals. " +
                                      "One or more signals were skipped because the new minimum exceeds their current maximum. " +
                                      "Please verify that values are correct.";
                ui_SettingNoticeText();
            }
        }


        /// <summary>
        /// Mirrors the minimum handler, with a limit of +1E13 and the comparison against the
        /// minimum box.
        /// </summary>
        private void ui_maximumValueTextBox_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            double minimum;
            List<DBCSignal> selectedSignals = GetSelectedSignals(ui_configuredSignalsListView.SelectedItems);
            if (selectedSignals.Count == 0)
            {
                UpdateUiSignalInformation();
                return;
            }

            // Validating Text knowing Text, not a number
            if (!Double.TryParse(ui_maximumValueTextBox.Text, out double maximum))
            {
                if (ui_maximumValueTextBox.Text != "") FlashRed(ui_maximumValueTextBox);
                UpdateUiSignalInformation();
                return;
            }
            // Validating Maximum Value is bigger than Minimum Value
            if (Double.TryParse(ui_minimumValueTextBox.Text, out minimum) && maximum <= minimum)
            {
                FlashRed(ui_maximumValueTextBox);
                UpdateUiSignalInformation();
                return;
            }
            // Validating Maximum Value is in the range independent of whether its parsable or not
            if (maximum > MIN_MAX_BORDER_VALUE)
            {
                FlashRed(ui_maximumValueTextBox);
                UpdateUiSignalInformation();
                return;
            }

            // Individual Modification influenced by set values
            bool notification = false;
            // With minima 0 and 20 and a new maximum of 15, the first signal gets 15 and the
            // second is skipped, which raises the notice.
            foreach (DBCSignal signal in selectedSignals)
            {
                if (signal.YAxisMinimumValue < maximum)
                {
                    signal.YAxisMaximumValue = maximum;
                }
                else
                {
                    notification = true;
                }
            }

            if (notification)
            {
                ui_noticeLabel.Text = "Note: The maximum value couldn't be applied to all selected signals. " +
                                      "One or more signals were skipped because the new maximum exceeds their current minimum. " +
                                      "Please verify that values are correct.";
                ui_SettingNoticeText();
            }
        }

        /// <summary>
        /// Returns to its caller at the await. After 20 seconds the label is hidden again on the UI
        /// thread.
        /// </summary>
        private async void ui_SettingNoticeText()
        {
            ui_noticeLabel.Visible = true;

            await Task.Delay(20000);
                
            ui_noticeLabel.Visible = false;
        }


        /// <summary>
        /// Writes the y-axis visible state to every selected signal when focus leaves the box.
        /// </summary>
        private void ui_yAxisEnabledSingleGraphCheckBox_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            List<DBCSignal> selectedSignals = GetSelectedSignals(ui_configuredSignalsListView.SelectedItems);
            if (selectedSignals.Count == 0)
            {
                UpdateUiSignalInformation();
                return;
            }

            foreach (DBCSignal signal in selectedSignals)
            {
                signal.YAxisEnabledSingleGraphView = (ui_yAxisEnabledSingleGraphCheckBox.CheckState == CheckState.Checked);
            }
        }

        /// <summary>
        /// Writes the drag and zoom state to every selected signal when focus leaves the box.
        /// </summary>
        private void ui_yAxisDragZoomCheckBox_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            List<DBCSignal> selectedSignals = GetSelectedSignals(ui_configuredSignalsListView.SelectedItems);
            if (selectedSignals.Count == 0)
            {
                UpdateUiSignalInformation();
                return;
            }

            foreach (DBCSignal signal in selectedSignals)
            {
                signal.YAxisDragZoomEnabled = (ui_yAxisDragZoomCheckBox.CheckState == CheckState.Checked);
            }
        }

        private void ui_dataValidityTimeUpDown_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            List<DBCSignal> selectedSignals = GetSelectedSignals(ui_configuredSignalsListView.SelectedItems);
            if (selectedSignals.Count == 0)
            {
                UpdateUiSignalInformation();
                return;
            }

            foreach (DBCSignal signal in selectedSignals)
            {
                // The value is bounded to 0 to 1,000,000 by the designer, so the cast to int
                // always fits.
                signal.DataValidityTime = (int)ui_dataValidityTimeUpDown.Value;
            }
        }
        #endregion

        /// <summary>
        /// A click on the Color cell with exactly one row selected opens the color dialog for that
        /// row's signal.
        /// </summary>
        private void ui_configuredSignalsListView_Click(object sender, EventArgs e)
        {
            if (ui_configuredSignalsListView.SelectedItems.Count != 1)
            {
                return;
            }

            Point mousePosition = ui_configuredSignalsListView.PointToClient(Control.MousePosition);
            ListViewHitTestInfo hit = ui_configuredSignalsListView.HitTest(mousePosition);
            // Finds the column of the clicked subitem. In data view the Color column is gone, so
            // this is never 4.
            int columnIndex = hit.Item.SubItems.IndexOf(hit.SubItem);
            if (columnIndex == LEGEND_COLOR_HEADER_COLUMN_INDEX)
            {
                DBCSignal signal = GetSelectedSignals(ui_configuredSignalsListView.SelectedItems)[0];
                ui_signalColorSelectionView.Color = signal.SignalColor;

                if (ui_signalColorSelectionView.ShowDialog() == DialogResult.OK)
                {
                    signal.SignalColor = ui_signalColorSelectionView.Color;
                    ui_configuredSignalsListView.SelectedItems[0].SubItems[LEGEND_COLOR_HEADER_COLUMN_INDEX].BackColor = ui_signalColorSelectionView.Color;
                    UpdateUiSignalInformation();
                }
            }
        }

        /// <summary>
        /// Enables the database button only for a single selection whose database minimum and
        /// maximum differ and whose maximum is not below its minimum. Values that print the same
        /// are treated as equal, and any exception while reading them gives false.
        /// </summary>
        private bool ui_MinMaxValueButton_Validation()
        {
            List<DBCSignal> selectedSignals = GetSelectedSignals(ui_configuredSignalsListView.SelectedItems);
            if (selectedSignals.Count != 1)
            {
                return false;
            }
            DBCSignal selectedSignal = selectedSignals[0];

            /* maximum and minimum values must not be equal and maximum must not be below minimum */
            try
            {
                double selectedSignalMinimum = selectedSignal.dMinimum;
                double selectedSignalMaximum = selectedSignal.dMaximum;

                if (selectedSignalMinimum.ToString() == selectedSignalMaximum.ToString() || selectedSignalMaximum < selectedSignalMinimum)
                {
                    return false;
                }
            }
            catch
            {
                return false;
            }
            return true;
        }


        /// <summary>
        /// Colors the box LightCoral for one second. The WinForms timer ticks on the UI thread, and
        /// on its first tick it restores the color, stops and disposes itself.
        /// </summary>
        private void FlashRed(TextBox box)
        {
            box.BackColor = Color.LightCoral;
            Timer timer = new Timer { Interval = 1000 };
            timer.Tick += (s, _) =>
            {
                box.ResetBackColor();
                timer.Stop();
                timer.Dispose();
            };
            timer.Start();
        }

        /// <summary>
        /// Disposes the designer's component container, which holds the tool tip.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Container that owns the tool tip, so it is released in Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private GroupBox ui_configuredSignalsGroupBox;
        private ListView ui_configuredSignalsListView;
        private Button ui_addSignalButton;
        private Button ui_deleteSignalButton;
        private ColumnHeader ui_signalNameHeader;
        private ColumnHeader ui_messageHeader;
        private ColumnHeader ui_databaseHeader;
        private Button ui_okButton;
        private Button ui_cancelButton;
        private Button ui_deleteAllSignalsButton;
        private Button ui_helpButton;
        /// <summary>
        /// Shared by both color editing paths.
        /// </summary>
        private ColorDialog ui_signalColorSelectionView;
        /// <summary>
        /// Created anew on each click of the Add button.
        /// </summary>
        private AddSignalDBCForm SignalDialog;
        private Label ui_messageNameLabel;
        private Label ui_messageIdentifierLabel;
        private Label ui_signalNameLabel;
        private Label ui_legendNameLabel;
        private TextBox ui_legendNameTextBox;
        private Label ui_messageIdentifierValue;
        private Label ui_signalNameValue;
        private Label ui_messageNameValue;
        private GroupBox ui_signalInformationGroupBox;
        private Button ui_copySignalFromButton;
        private ColumnHeader ui_sourceNodeHeader;
        private Label ui_channelLabel;
        private Label ui_channelValue;
        private GroupBox ui_signalGraphSettingsGroupBox;
        private Label ui_signalVisibleSingleGraphLabel;
        private CheckBox ui_signalVisibleSingleGraphCheckBox;
        private ColumnHeader ui_colorHeader;
        private Label ui_databaseNameLabel;
        private Label ui_databaseNameValue;
        private Label ui_sourceNodeNameLabel;
        private Label ui_sourceNodeNameValue;
        private Label ui_signalColorLabel;
        private Button ui_signalColorButton;
        private Label ui_signalVisibleMultipleGraphLabel;
        private CheckBox ui_signalVisibleMultipleGraphCheckBox;
        private Label ui_maximumValueLabel;
        private Label ui_minimumValueLabel;
        private TextBox ui_maximumValueTextBox;
        private TextBox ui_minimumValueTextBox;
        private CheckBox ui_yAxisEnabledSingleGraphCheckBox;
        private Label ui_yaxisEnabledSingleGraphLabel;
        private Label ui_yAxisDragZoomLabel;
        private CheckBox ui_yAxisDragZoomCheckBox;
        private GroupBox ui_signalDataSettingsGroupBox;
        private Label ui_dataValidityTimeLabel;
        private Label ui_dataValidityTimeUnitLabel;
        private NumericUpDown ui_dataValidityTimeUpDown;
        private TextBox ui_nameTextBox;
        private Label ui_nameLabel;
        private GroupBox ui_singleGraphViewSettingsGroupBox;
        private Button ui_MinMaxValueButton;
        private ToolTip ui_dbCopyToolTip;
        /// <summary>
        /// Shown for 20 seconds when a min or max change skips some signals.
        /// </summary>
        private Label ui_noticeLabel;
        private Panel ui_noticePanel;

        /// <summary>
        /// Builds the designer layout and wires every handler. The list view is owner-drawn, sorted
        /// ascending, uses full-row selection and keeps its selection visible without focus. Both
        /// name boxes share one Validating handler, the validity up-down steps by 100 up to
        /// 1,000,000, and Enter and Escape map to OK and Cancel.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.ui_configuredSignalsGroupBox = new GroupBox();
            this.ui_copySignalFromButton = new Button();
            this.ui_deleteAllSignalsButton = new Button();
            this.ui_deleteSignalButton = new Button();
            this.ui_addSignalButton = new Button();
            this.ui_configuredSignalsListView = new ListView();
            this.ui_signalNameHeader = new ColumnHeader();
            this.ui_messageHeader = new ColumnHeader();
            this.ui_databaseHeader = new ColumnHeader();
            this.ui_sourceNodeHeader = new ColumnHeader();
            this.ui_colorHeader = new ColumnHeader();
            this.ui_okButton = new Button();
            this.ui_cancelButton = new Button();
            this.ui_helpButton = new Button();
            this.ui_signalColorSelectionView = new ColorDialog();
            this.ui_messageNameLabel = new Label();
            this.ui_messageIdentifierLabel = new Label();
            this.ui_signalNameLabel = new Label();
            this.ui_legendNameLabel = new Label();
            this.ui_legendNameTextBox = new TextBox();
            this.ui_messageIdentifierValue = new Label();
            this.ui_signalNameValue = new Label();
            this.ui_messageNameValue = new Label();
            this.ui_signalInformationGroupBox = new GroupBox();
            this.ui_signalGraphSettingsGroupBox = new GroupBox();
            this.ui_MinMaxValueButton = new Button();
            this.ui_singleGraphViewSettingsGroupBox = new GroupBox();
            this.ui_yAxisEnabledSingleGraphCheckBox = new CheckBox();
            this.ui_yAxisDragZoomCheckBox = new CheckBox();
            this.ui_yAxisDragZoomLabel = new Label();
            this.ui_yaxisEnabledSingleGraphLabel = new Label();
            this.ui_maximumValueTextBox = new TextBox();
            this.ui_minimumValueTextBox = new TextBox();
            this.ui_maximumValueLabel = new Label();
            this.ui_minimumValueLabel = new Label();
            this.ui_signalVisibleMultipleGraphCheckBox = new CheckBox();
            this.ui_signalVisibleMultipleGraphLabel = new Label();
            this.ui_signalColorButton = new Button();
            this.ui_signalColorLabel = new Label();
            this.ui_signalVisibleSingleGraphCheckBox = new CheckBox();
            this.ui_signalVisibleSingleGraphLabel = new Label();
            this.ui_signalDataSettingsGroupBox = new GroupBox();
            this.ui_nameTextBox = new TextBox();
            this.ui_nameLabel = new Label();
            this.ui_dataValidityTimeUpDown = new NumericUpDown();
            this.ui_dataValidityTimeUnitLabel = new Label();
            this.ui_dataValidityTimeLabel = new Label();
            this.ui_sourceNodeNameValue = new Label();
            this.ui_sourceNodeNameLabel = new Label();
            this.ui_databaseNameValue = new Label();
            this.ui_databaseNameLabel = new Label();
            this.ui_channelValue = new Label();
            this.ui_channelLabel = new Label();
            this.ui_noticeLabel = new Label();
            this.ui_dbCopyToolTip = new ToolTip(this.components);
            this.ui_noticePanel = new Panel();
            this.ui_configuredSignalsGroupBox.SuspendLayout();
            this.ui_signalInformationGroupBox.SuspendLayout();
            this.ui_signalGraphSettingsGroupBox.SuspendLayout();
            this.ui_singleGraphViewSettingsGroupBox.SuspendLayout();
            this.ui_signalDataSettingsGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ui_dataValidityTimeUpDown)).BeginInit();
            this.ui_noticePanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // ui_configuredSignalsGroupBox
            // 
            this.ui_configuredSignalsGroupBox.Controls.Add(this.ui_copySignalFromButton);
            this.ui_configuredSignalsGroupBox.Controls.Add(this.ui_deleteAllSignalsButton);
            this.ui_configuredSignalsGroupBox.Controls.Add(this.ui_deleteSignalButton);
            this.ui_configuredSignalsGroupBox.Controls.Add(this.ui_addSignalButton);
            this.ui_configuredSignalsGroupBox.Controls.Add(this.ui_configuredSignalsListView);
            this.ui_configuredSignalsGroupBox.Location = new Point(10, 10);
            this.ui_configuredSignalsGroupBox.Name = "ui_configuredSignalsGroupBox";
            this.ui_configuredSignalsGroupBox.Size = new Size(464, 425);
            this.ui_configuredSignalsGroupBox.TabIndex = 0;
            this.ui_configuredSignalsGroupBox.TabStop = false;
            this.ui_configuredSignalsGroupBox.Text = "Configured signals";
            // 
            // ui_copySignalFromButton
            // 
            this.ui_copySignalFromButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.ui_copySignalFromButton.BackColor = SystemColors.Control;
            this.ui_copySignalFromButton.Location = new Point(122, 390);
            this.ui_copySignalFromButton.Margin = new Padding(0);
            this.ui_copySignalFromButton.Name = "ui_copySignalFromButton";
            this.ui_copySignalFromButton.Size = new Size(107, 25);
            this.ui_copySignalFromButton.TabIndex = 2;
            this.ui_copySignalFromButton.Text = "Add from data...";
            this.ui_copySignalFromButton.UseVisualStyleBackColor = false;
            this.ui_copySignalFromButton.Click += new EventHandler(this.ui_copySignalFromButton_Click);
            // 
            // ui_deleteAllSignalsButton
            // 
            this.ui_deleteAllSignalsButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.ui_deleteAllSignalsButton.BackColor = SystemColors.Control;
            this.ui_deleteAllSignalsButton.Location = new Point(346, 390);
            this.ui_deleteAllSignalsButton.Margin = new Padding(0);
            this.ui_deleteAllSignalsButton.Name = "ui_deleteAllSignalsButton";
            this.ui_deleteAllSignalsButton.Size = new Size(108, 25);
            this.ui_deleteAllSignalsButton.TabIndex = 4;
            this.ui_deleteAllSignalsButton.Text = "Delete all";
            this.ui_deleteAllSignalsButton.UseVisualStyleBackColor = false;
            this.ui_deleteAllSignalsButton.Click += new EventHandler(this.ui_deleteAllSignalsButton_Click);
            // 
            // ui_deleteSignalButton
            // 
            this.ui_deleteSignalButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.ui_deleteSignalButton.BackColor = SystemColors.Control;
            this.ui_deleteSignalButton.Location = new Point(234, 390);
            this.ui_deleteSignalButton.Margin = new Padding(0);
            this.ui_deleteSignalButton.Name = "ui_deleteSignalButton";
            this.ui_deleteSignalButton.Size = new Size(107, 25);
            this.ui_deleteSignalButton.TabIndex = 3;
            this.ui_deleteSignalButton.Text = "Delete";
            this.ui_deleteSignalButton.UseVisualStyleBackColor = false;
            this.ui_deleteSignalButton.Click += new EventHandler(this.ui_deleteSignalButton_Click);
            // 
            // ui_addSignalButton
            // 
            this.ui_addSignalButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.ui_addSignalButton.BackColor = SystemColors.Control;
            this.ui_addSignalButton.Location = new Point(10, 390);
            this.ui_addSignalButton.Margin = new Padding(0);
            this.ui_addSignalButton.Name = "ui_addSignalButton";
            this.ui_addSignalButton.Size = new Size(107, 25);
            this.ui_addSignalButton.TabIndex = 1;
            this.ui_addSignalButton.Text = "Add...";
            this.ui_addSignalButton.UseVisualStyleBackColor = false;
            this.ui_addSignalButton.Click += new EventHandler(this.ui_addSignalButton_Click);
            // 
            // ui_configuredSignalsListView
            // 
            this.ui_configuredSignalsListView.Columns.AddRange(new ColumnHeader[] {
                this.ui_signalNameHeader,
                this.ui_messageHeader,
                this.ui_databaseHeader,
                this.ui_sourceNodeHeader,
                this.ui_colorHeader});
            this.ui_configuredSignalsListView.FullRowSelect = true;
            this.ui_configuredSignalsListView.HideSelection = false;
            this.ui_configuredSignalsListView.Location = new Point(10, 20);
            this.ui_configuredSignalsListView.Name = "ui_configuredSignalsListView";
            this.ui_configuredSignalsListView.OwnerDraw = true;
            this.ui_configuredSignalsListView.Size = new Size(444, 365);
            this.ui_configuredSignalsListView.Sorting = SortOrder.Ascending;
            this.ui_configuredSignalsListView.TabIndex = 0;
            this.ui_configuredSignalsListView.UseCompatibleStateImageBehavior = false;
            this.ui_configuredSignalsListView.View = View.Details;
            this.ui_configuredSignalsListView.DrawColumnHeader += new DrawListViewColumnHeaderEventHandler(this.ui_configuredSignalsListView_DrawColumnHeader);
            this.ui_configuredSignalsListView.DrawItem += new DrawListViewItemEventHandler(this.ui_configuredSignalsListView_DrawItem);
            this.ui_configuredSignalsListView.DrawSubItem += new DrawListViewSubItemEventHandler(this.ui_configuredSignalsListView_DrawSubItem);
            this.ui_configuredSignalsListView.SelectedIndexChanged += new EventHandler(this.ui_configuredSignalsListView_SelectedIndexChanged);
            this.ui_configuredSignalsListView.Click += new EventHandler(this.ui_configuredSignalsListView_Click);
            // 
            // ui_signalNameHeader
            // 
            this.ui_signalNameHeader.Text = "Signal name";
            this.ui_signalNameHeader.Width = 141;
            // 
            // ui_messageHeader
            // 
            this.ui_messageHeader.Text = "Message name";
            this.ui_messageHeader.Width = 88;
            // 
            // ui_databaseHeader
            // 
            this.ui_databaseHeader.Text = "Database";
            this.ui_databaseHeader.Width = 79;
            // 
            // ui_sourceNodeHeader
            // 
            this.ui_sourceNodeHeader.Text = "Source node";
            this.ui_sourceNodeHeader.Width = 77;
            // 
            // ui_colorHeader
            // 
            this.ui_colorHeader.Text = "Color";
            this.ui_colorHeader.TextAlign = HorizontalAlignment.Center;
            this.ui_colorHeader.Width = 40;
            // 
            // ui_okButton
            // 
            this.ui_okButton.BackColor = SystemColors.Control;
            this.ui_okButton.DialogResult = DialogResult.OK;
            this.ui_okButton.Location = new Point(550, 440);
            this.ui_okButton.Margin = new Padding(0);
            this.ui_okButton.Name = "ui_okButton";
            this.ui_okButton.Size = new Size(75, 25);
            this.ui_okButton.TabIndex = 1;
            this.ui_okButton.Text = "OK";
            this.ui_okButton.UseVisualStyleBackColor = false;
            this.ui_okButton.Click += new EventHandler(this.ui_okButton_Click);
            // 
            // ui_cancelButton
            // 
            this.ui_cancelButton.BackColor = SystemColors.Control;
            this.ui_cancelButton.DialogResult = DialogResult.Cancel;
            this.ui_cancelButton.Location = new Point(630, 440);
            this.ui_cancelButton.Margin = new Padding(0);
            this.ui_cancelButton.Name = "ui_cancelButton";
            this.ui_cancelButton.Size = new Size(75, 25);
            this.ui_cancelButton.TabIndex = 2;
            this.ui_cancelButton.Text = "Cancel";
            this.ui_cancelButton.UseVisualStyleBackColor = false;
            this.ui_cancelButton.Click += new EventHandler(this.e_cancelButton_Click);
            // 
            // ui_helpButton
            // 
            this.ui_helpButton.BackColor = SystemColors.Control;
            this.ui_helpButton.Location = new Point(710, 440);
            this.ui_helpButton.Margin = new Padding(0);
            this.ui_helpButton.Name = "ui_helpButton";
            this.ui_helpButton.Size = new Size(75, 25);
            this.ui_helpButton.TabIndex = 3;
            this.ui_helpButton.Text = "Help";
            this.ui_helpButton.UseVisualStyleBackColor = false;
            this.ui_helpButton.Click += new EventHandler(this.e_helpButton_Click);
            // 
            // ui_messageNameLabel
            // 
            this.ui_messageNameLabel.Location = new Point(10, 40);
            this.ui_messageNameLabel.Name = "ui_messageNameLabel";
            this.ui_messageNameLabel.Size = new Size(100, 16);
            this.ui_messageNameLabel.TabIndex = 0;
            this.ui_messageNameLabel.Text = "Message name:";
            // 
            // ui_messageIdentifierLabel
            // 
            this.ui_messageIdentifierLabel.Location = new Point(10, 100);
            this.ui_messageIdentifierLabel.Name = "ui_messageIdentifierLabel";
            this.ui_messageIdentifierLabel.Size = new Size(100, 16);
            this.ui_messageIdentifierLabel.TabIndex = 0;
            this.ui_messageIdentifierLabel.Text = "Message identifier:";
            // 
            // ui_signalNameLabel
            // 
            this.ui_signalNameLabel.Location = new Point(10, 20);
            this.ui_signalNameLabel.Name = "ui_signalNameLabel";
            this.ui_signalNameLabel.Size = new Size(100, 16);
            this.ui_signalNameLabel.TabIndex = 8;
            this.ui_signalNameLabel.Text = "Signal name:";
            // 
            // ui_legendNameLabel
            // 
            this.ui_legendNameLabel.Location = new Point(10, 20);
            this.ui_legendNameLabel.Name = "ui_legendNameLabel";
            this.ui_legendNameLabel.Size = new Size(100, 16);
            this.ui_legendNameLabel.TabIndex = 0;
            this.ui_legendNameLabel.Text = "Legend name:";
            // 
            // ui_legendNameTextBox
            // 
            this.ui_legendNameTextBox.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.ui_legendNameTextBox.Location = new Point(120, 18);
            this.ui_legendNameTextBox.Name = "ui_legendNameTextBox";
            this.ui_legendNameTextBox.Size = new Size(150, 20);
            this.ui_legendNameTextBox.TabIndex = 1;
            this.ui_legendNameTextBox.WordWrap = false;
            this.ui_legendNameTextBox.Validating += new System.ComponentModel.CancelEventHandler(this.ui_shortNameTextBox_Validating);
            // 
            // ui_messageIdentifierValue
            // 
            this.ui_messageIdentifierValue.Location = new Point(130, 100);
            this.ui_messageIdentifierValue.Name = "ui_messageIdentifierValue";
            this.ui_messageIdentifierValue.Size = new Size(160, 13);
            this.ui_messageIdentifierValue.TabIndex = 0;
            // 
            // ui_signalNameValue
            // 
            this.ui_signalNameValue.Location = new Point(130, 20);
            this.ui_signalNameValue.Name = "ui_signalNameValue";
            this.ui_signalNameValue.Size = new Size(160, 13);
            this.ui_signalNameValue.TabIndex = 0;
            // 
            // ui_messageNameValue
            // 
            this.ui_messageNameValue.Location = new Point(130, 40);
            this.ui_messageNameValue.Name = "ui_messageNameValue";
            this.ui_messageNameValue.Size = new Size(160, 13);
            this.ui_messageNameValue.TabIndex = 0;
            // 
            // ui_signalInformationGroupBox
            // 
            this.ui_signalInformationGroupBox.Controls.Add(this.ui_signalGraphSettingsGroupBox);
            this.ui_signalInformationGroupBox.Controls.Add(this.ui_signalDataSettingsGroupBox);
            this.ui_signalInformationGroupBox.Controls.Add(this.ui_sourceNodeNameValue);
            this.ui_signalInformationGroupBox.Controls.Add(this.ui_sourceNodeNameLabel);
            this.ui_signalInformationGroupBox.Controls.Add(this.ui_databaseNameValue);
            this.ui_signalInformationGroupBox.Controls.Add(this.ui_databaseNameLabel);
            this.ui_signalInformationGroupBox.Controls.Add(this.ui_channelValue);
            this.ui_signalInformationGroupBox.Controls.Add(this.ui_channelLabel);
            this.ui_signalInformationGroupBox.Controls.Add(this.ui_messageNameValue);
            this.ui_signalInformationGroupBox.Controls.Add(this.ui_signalNameValue);
            this.ui_signalInformationGroupBox.Controls.Add(this.ui_messageIdentifierValue);
            this.ui_signalInformationGroupBox.Controls.Add(this.ui_signalNameLabel);
            this.ui_signalInformationGroupBox.Controls.Add(this.ui_messageIdentifierLabel);
            this.ui_signalInformationGroupBox.Controls.Add(this.ui_messageNameLabel);
            this.ui_signalInformationGroupBox.Location = new Point(484, 10);
            this.ui_signalInformationGroupBox.Name = "ui_signalInformationGroupBox";
            this.ui_signalInformationGroupBox.Size = new Size(300, 425);
            this.ui_signalInformationGroupBox.TabIndex = 4;
            this.ui_signalInformationGroupBox.TabStop = false;
            this.ui_signalInformationGroupBox.Text = "Signal information";
            // 
            // ui_signalGraphSettingsGroupBox
            // 
            this.ui_signalGraphSettingsGroupBox.Controls.Add(this.ui_MinMaxValueButton);
            this.ui_signalGraphSettingsGroupBox.Controls.Add(this.ui_singleGraphViewSettingsGroupBox);
            this.ui_signalGraphSettingsGroupBox.Controls.Add(this.ui_maximumValueTextBox);
            this.ui_signalGraphSettingsGroupBox.Controls.Add(this.ui_minimumValueTextBox);
            this.ui_signalGraphSettingsGroupBox.Controls.Add(this.ui_maximumValueLabel);
            this.ui_signalGraphSettingsGroupBox.Controls.Add(this.ui_minimumValueLabel);
            this.ui_signalGraphSettingsGroupBox.Controls.Add(this.ui_signalVisibleMultipleGraphCheckBox);
            this.ui_signalGraphSettingsGroupBox.Controls.Add(this.ui_signalVisibleMultipleGraphLabel);
            this.ui_signalGraphSettingsGroupBox.Controls.Add(this.ui_signalColorButton);
            this.ui_signalGraphSettingsGroupBox.Controls.Add(this.ui_signalColorLabel);
            this.ui_signalGraphSettingsGroupBox.Controls.Add(this.ui_signalVisibleSingleGraphCheckBox);
            this.ui_signalGraphSettingsGroupBox.Controls.Add(this.ui_signalVisibleSingleGraphLabel);
            this.ui_signalGraphSettingsGroupBox.Controls.Add(this.ui_legendNameTextBox);
            this.ui_signalGraphSettingsGroupBox.Controls.Add(this.ui_legendNameLabel);
            this.ui_signalGraphSettingsGroupBox.Location = new Point(10, 145);
            this.ui_signalGraphSettingsGroupBox.Name = "ui_signalGraphSettingsGroupBox";
            this.ui_signalGraphSettingsGroupBox.Size = new Size(280, 270);
            this.ui_signalGraphSettingsGroupBox.TabIndex = 1;
            this.ui_signalGraphSettingsGroupBox.TabStop = false;
            this.ui_signalGraphSettingsGroupBox.Text = "Graph settings";
            // 
            // ui_MinMaxValueButton
            // 
            this.ui_MinMaxValueButton.FlatAppearance.BorderSize = 0;
            this.ui_MinMaxValueButton.FlatStyle = FlatStyle.Flat;
            this.ui_MinMaxValueButton.Image = CanCommon.Properties.Resources.Icon_database_24x24;
            this.ui_MinMaxValueButton.Location = new Point(250, 81);
            this.ui_MinMaxValueButton.Name = "ui_MinMaxValueButton";
            this.ui_MinMaxValueButton.Size = new Size(24, 24);
            this.ui_MinMaxValueButton.TabIndex = 3;
            this.ui_dbCopyToolTip.SetToolTip(this.ui_MinMaxValueButton, "Copy the Min and Max values from the database");
            this.ui_MinMaxValueButton.UseVisualStyleBackColor = true;
            this.ui_MinMaxValueButton.Click += new EventHandler(this.ui_MinMaxValueButton_Click);
            // 
            // ui_singleGraphViewSettingsGroupBox
            // 
            this.ui_singleGraphViewSettingsGroupBox.Controls.Add(this.ui_yAxisEnabledSingleGraphCheckBox);
            this.ui_singleGraphViewSettingsGroupBox.Controls.Add(this.ui_yAxisDragZoomCheckBox);
            this.ui_singleGraphViewSettingsGroupBox.Controls.Add(this.ui_yAxisDragZoomLabel);
            this.ui_singleGraphViewSettingsGroupBox.Controls.Add(this.ui_yaxisEnabledSingleGraphLabel);
            this.ui_singleGraphViewSettingsGroupBox.Location = new Point(10, 181);
            this.ui_singleGraphViewSettingsGroupBox.Name = "ui_singleGraphViewSettingsGroupBox";
            this.ui_singleGraphViewSettingsGroupBox.Size = new Size(260, 71);
            this.ui_singleGraphViewSettingsGroupBox.TabIndex = 42;
            this.ui_singleGraphViewSettingsGroupBox.TabStop = false;
            this.ui_singleGraphViewSettingsGroupBox.Text = "Single graph view";
            // 
            // ui_yAxisEnabledSingleGraphCheckBox
            // 
            this.ui_yAxisEnabledSingleGraphCheckBox.AutoSize = true;
            this.ui_yAxisEnabledSingleGraphCheckBox.Location = new Point(233, 22);
            this.ui_yAxisEnabledSingleGraphCheckBox.Name = "ui_yAxisEnabledSingleGraphCheckBox";
            this.ui_yAxisEnabledSingleGraphCheckBox.Size = new Size(15, 14);
            this.ui_yAxisEnabledSingleGraphCheckBox.TabIndex = 0;
            this.ui_yAxisEnabledSingleGraphCheckBox.UseVisualStyleBackColor = true;
            this.ui_yAxisEnabledSingleGraphCheckBox.Validating += new System.ComponentModel.CancelEventHandler(this.ui_yAxisEnabledSingleGraphCheckBox_Validating);
            // 
            // ui_yAxisDragZoomCheckBox
            // 
            this.ui_yAxisDragZoomCheckBox.AutoSize = true;
            this.ui_yAxisDragZoomCheckBox.Location = new Point(233, 47);
            this.ui_yAxisDragZoomCheckBox.Name = "ui_yAxisDragZoomCheckBox";
            this.ui_yAxisDragZoomCheckBox.Size = new Size(15, 14);
            this.ui_yAxisDragZoomCheckBox.TabIndex = 1;
            this.ui_yAxisDragZoomCheckBox.UseVisualStyleBackColor = true;
            this.ui_yAxisDragZoomCheckBox.Validating += new System.ComponentModel.CancelEventHandler(this.ui_yAxisDragZoomCheckBox_Validating);
            // 
            // ui_yAxisDragZoomLabel
            // 
            this.ui_yAxisDragZoomLabel.Location = new Point(10, 45);
            this.ui_yAxisDragZoomLabel.Name = "ui_yAxisDragZoomLabel";
            this.ui_yAxisDragZoomLabel.Size = new Size(166, 14);
            this.ui_yAxisDragZoomLabel.TabIndex = 40;
            this.ui_yAxisDragZoomLabel.Text = "Y-axis drag and zoom enabled:";
            // 
            // ui_yaxisEnabledSingleGraphLabel
            // 
            this.ui_yaxisEnabledSingleGraphLabel.Location = new Point(10, 20);
            this.ui_yaxisEnabledSingleGraphLabel.Name = "ui_yaxisEnabledSingleGraphLabel";
            this.ui_yaxisEnabledSingleGraphLabel.Size = new Size(100, 13);
            this.ui_yaxisEnabledSingleGraphLabel.TabIndex = 38;
            this.ui_yaxisEnabledSingleGraphLabel.Text = "Y-axis Visible:";
            // 
            // ui_maximumValueTextBox
            // 
            this.ui_maximumValueTextBox.Location = new Point(120, 98);
            this.ui_maximumValueTextBox.Name = "ui_maximumValueTextBox";
            this.ui_maximumValueTextBox.Size = new Size(130, 22);
            this.ui_maximumValueTextBox.TabIndex = 37;
            this.ui_maximumValueTextBox.Validating += new System.ComponentModel.CancelEventHandler(this.ui_maximumValueTextBox_Validating);
            // 
            // ui_minimumValueTextBox
            // 
            this.ui_minimumValueTextBox.Location = new Point(120, 71);
            this.ui_minimumValueTextBox.Name = "ui_minimumValueTextBox";
            this.ui_minimumValueTextBox.Size = new Size(130, 22);
            this.ui_minimumValueTextBox.TabIndex = 36;
            this.ui_minimumValueTextBox.Validating += new System.ComponentModel.CancelEventHandler(this.ui_minimumValueTextBox_Validating);
            // 
            // ui_maximumValueLabel
            // 
            this.ui_maximumValueLabel.Location = new Point(10, 100);
            this.ui_maximumValueLabel.Name = "ui_maximumValueLabel";
            this.ui_maximumValueLabel.Size = new Size(100, 16);
            this.ui_maximumValueLabel.TabIndex = 35;
            this.ui_maximumValueLabel.Text = "Maximum value:";
            // 
            // ui_minimumValueLabel
            // 
            this.ui_minimumValueLabel.Location = new Point(10, 73);
            this.ui_minimumValueLabel.Name = "ui_minimumValueLabel";
            this.ui_minimumValueLabel.Size = new Size(100, 16);
            this.ui_minimumValueLabel.TabIndex = 34;
            this.ui_minimumValueLabel.Text = "Minimum value:";
            // 
            // ui_signalVisibleMultipleGraphCheckBox
            // 
            this.ui_signalVisibleMultipleGraphCheckBox.AutoSize = true;
            this.ui_signalVisibleMultipleGraphCheckBox.Location = new Point(243, 157);
            this.ui_signalVisibleMultipleGraphCheckBox.Name = "ui_signalVisibleMultipleGraphCheckBox";
            this.ui_signalVisibleMultipleGraphCheckBox.Size = new Size(15, 14);
            this.ui_signalVisibleMultipleGraphCheckBox.TabIndex = 33;
            this.ui_signalVisibleMultipleGraphCheckBox.UseVisualStyleBackColor = true;
            this.ui_signalVisibleMultipleGraphCheckBox.Validating += new System.ComponentModel.CancelEventHandler(this.ui_signalVisibleMultipleGraphCheckBox_Validating);
            // 
            // ui_signalVisibleMultipleGraphLabel
            // 
            this.ui_signalVisibleMultipleGraphLabel.Location = new Point(10, 155);
            this.ui_signalVisibleMultipleGraphLabel.Name = "ui_signalVisibleMultipleGraphLabel";
            this.ui_signalVisibleMultipleGraphLabel.Size = new Size(200, 16);
            this.ui_signalVisibleMultipleGraphLabel.TabIndex = 32;
            this.ui_signalVisibleMultipleGraphLabel.Text = "Visible in multiple graph view:";
            // 
            // ui_signalColorButton
            // 
            this.ui_signalColorButton.Location = new Point(120, 44);
            this.ui_signalColorButton.Name = "ui_signalColorButton";
            this.ui_signalColorButton.Size = new Size(18, 18);
            this.ui_signalColorButton.TabIndex = 2;
            this.ui_signalColorButton.UseVisualStyleBackColor = true;
            this.ui_signalColorButton.Click += new EventHandler(this.ui_signalColorButton_Click);
            // 
            // ui_signalColorLabel
            // 
            this.ui_signalColorLabel.Location = new Point(10, 45);
            this.ui_signalColorLabel.Name = "ui_signalColorLabel";
            this.ui_signalColorLabel.Size = new Size(100, 16);
            this.ui_signalColorLabel.TabIndex = 30;
            this.ui_signalColorLabel.Text = "Signal color:";
            // 
            // ui_signalVisibleSingleGraphCheckBox
            // 
            this.ui_signalVisibleSingleGraphCheckBox.AutoSize = true;
            this.ui_signalVisibleSingleGraphCheckBox.Location = new Point(243, 132);
            this.ui_signalVisibleSingleGraphCheckBox.Name = "ui_signalVisibleSingleGraphCheckBox";
            this.ui_signalVisibleSingleGraphCheckBox.Size = new Size(15, 14);
            this.ui_signalVisibleSingleGraphCheckBox.TabIndex = 5;
            this.ui_signalVisibleSingleGraphCheckBox.UseVisualStyleBackColor = true;
            this.ui_signalVisibleSingleGraphCheckBox.Validating += new System.ComponentModel.CancelEventHandler(this.ui_signalVisibleSingleGraphCheckBox_Validating);
            // 
            // ui_signalVisibleSingleGraphLabel
            // 
            this.ui_signalVisibleSingleGraphLabel.Location = new Point(10, 130);
            this.ui_signalVisibleSingleGraphLabel.Name = "ui_signalVisibleSingleGraphLabel";
            this.ui_signalVisibleSingleGraphLabel.Size = new Size(200, 16);
            this.ui_signalVisibleSingleGraphLabel.TabIndex = 4;
            this.ui_signalVisibleSingleGraphLabel.Text = "Visible in single graph view:";
            // 
            // ui_signalDataSettingsGroupBox
            // 
            this.ui_signalDataSettingsGroupBox.Controls.Add(this.ui_nameTextBox);
            this.ui_signalDataSettingsGroupBox.Controls.Add(this.ui_nameLabel);
            this.ui_signalDataSettingsGroupBox.Controls.Add(this.ui_dataValidityTimeUpDown);
            this.ui_signalDataSettingsGroupBox.Controls.Add(this.ui_dataValidityTimeUnitLabel);
            this.ui_signalDataSettingsGroupBox.Controls.Add(this.ui_dataValidityTimeLabel);
            this.ui_signalDataSettingsGroupBox.Location = new Point(10, 145);
            this.ui_signalDataSettingsGroupBox.Name = "ui_signalDataSettingsGroupBox";
            this.ui_signalDataSettingsGroupBox.Size = new Size(280, 75);
            this.ui_signalDataSettingsGroupBox.TabIndex = 14;
            this.ui_signalDataSettingsGroupBox.TabStop = false;
            this.ui_signalDataSettingsGroupBox.Text = "Data settings";
            // 
            // ui_nameTextBox
            // 
            this.ui_nameTextBox.Location = new Point(110, 18);
            this.ui_nameTextBox.Name = "ui_nameTextBox";
            this.ui_nameTextBox.Size = new Size(160, 22);
            this.ui_nameTextBox.TabIndex = 38;
            this.ui_nameTextBox.Validating += new System.ComponentModel.CancelEventHandler(this.ui_shortNameTextBox_Validating);
            // 
            // ui_nameLabel
            // 
            this.ui_nameLabel.Location = new Point(10, 20);
            this.ui_nameLabel.Name = "ui_nameLabel";
            this.ui_nameLabel.Size = new Size(100, 16);
            this.ui_nameLabel.TabIndex = 37;
            this.ui_nameLabel.Text = "Name:";
            // 
            // ui_dataValidityTimeUpDown
            // 
            this.ui_dataValidityTimeUpDown.Increment = new decimal(new int[] { 100, 0, 0, 0 });
            this.ui_dataValidityTimeUpDown.Location = new Point(110, 45);
            this.ui_dataValidityTimeUpDown.Maximum = new decimal(new int[] { 1000000, 0, 0, 0 });
            this.ui_dataValidityTimeUpDown.Name = "ui_dataValidityTimeUpDown";
            this.ui_dataValidityTimeUpDown.Size = new Size(142, 22);
            this.ui_dataValidityTimeUpDown.TabIndex = 25;
            this.ui_dataValidityTimeUpDown.Validating += new System.ComponentModel.CancelEventHandler(this.ui_dataValidityTimeUpDown_Validating);
            // 
            // ui_dataValidityTimeUnitLabel
            // 
            this.ui_dataValidityTimeUnitLabel.Location = new Point(252, 51);
            this.ui_dataValidityTimeUnitLabel.Name = "ui_dataValidityTimeUnitLabel";
            this.ui_dataValidityTimeUnitLabel.Size = new Size(20, 16);
            this.ui_dataValidityTimeUnitLabel.TabIndex = 1;
            this.ui_dataValidityTimeUnitLabel.Text = "ms";
            this.ui_dataValidityTimeUnitLabel.TextAlign = ContentAlignment.TopRight;
            // 
            // ui_dataValidityTimeLabel
            // 
            this.ui_dataValidityTimeLabel.Location = new Point(10, 47);
            this.ui_dataValidityTimeLabel.Name = "ui_dataValidityTimeLabel";
            this.ui_dataValidityTimeLabel.Size = new Size(100, 16);
            this.ui_dataValidityTimeLabel.TabIndex = 14;
            this.ui_dataValidityTimeLabel.Text = "Data validity time:";
            // 
            // ui_sourceNodeNameValue
            // 
            this.ui_sourceNodeNameValue.Location = new Point(130, 80);
            this.ui_sourceNodeNameValue.Name = "ui_sourceNodeNameValue";
            this.ui_sourceNodeNameValue.Size = new Size(160, 13);
            this.ui_sourceNodeNameValue.TabIndex = 0;
            // 
            // ui_sourceNodeNameLabel
            // 
            this.ui_sourceNodeNameLabel.Location = new Point(10, 80);
            this.ui_sourceNodeNameLabel.Name = "ui_sourceNodeNameLabel";
            this.ui_sourceNodeNameLabel.Size = new Size(100, 16);
            this.ui_sourceNodeNameLabel.TabIndex = 0;
            this.ui_sourceNodeNameLabel.Text = "Source node:";
            // 
            // ui_databaseNameValue
            // 
            this.ui_databaseNameValue.Location = new Point(130, 60);
            this.ui_databaseNameValue.Name = "ui_databaseNameValue";
            this.ui_databaseNameValue.Size = new Size(160, 13);
            this.ui_databaseNameValue.TabIndex = 0;
            // 
            // ui_databaseNameLabel
            // 
            this.ui_databaseNameLabel.Location = new Point(10, 60);
            this.ui_databaseNameLabel.Name = "ui_databaseNameLabel";
            this.ui_databaseNameLabel.Size = new Size(100, 16);
            this.ui_databaseNameLabel.TabIndex = 0;
            this.ui_databaseNameLabel.Text = "Database:";
            // 
            // ui_channelValue
            // 
            this.ui_channelValue.Location = new Point(130, 120);
            this.ui_channelValue.Name = "ui_channelValue";
            this.ui_channelValue.Size = new Size(160, 13);
            this.ui_channelValue.TabIndex = 0;
            // 
            // ui_channelLabel
            // 
            this.ui_channelLabel.Location = new Point(10, 120);
            this.ui_channelLabel.Name = "ui_channelLabel";
            this.ui_channelLabel.Size = new Size(100, 16);
            this.ui_channelLabel.TabIndex = 0;
            this.ui_channelLabel.Text = "Channel:";
            // 
            // ui_noticeLabel
            // 
            this.ui_noticeLabel.ForeColor = Color.Firebrick;
            this.ui_noticeLabel.Location = new Point(3, 0);
            this.ui_noticeLabel.Name = "ui_noticeLabel";
            this.ui_noticeLabel.Size = new Size(530, 33);
            this.ui_noticeLabel.TabIndex = 44;
            this.ui_noticeLabel.Visible = false;
            // 
            // ui_noticePanel
            // 
            this.ui_noticePanel.Controls.Add(this.ui_noticeLabel);
            this.ui_noticePanel.Location = new Point(0, 440);
            this.ui_noticePanel.Name = "ui_noticePanel";
            this.ui_noticePanel.Size = new Size(533, 33);
            this.ui_noticePanel.TabIndex = 5;
            // 
            // SignalConfigurationView
            // 
            this.AcceptButton = this.ui_okButton;
            this.AutoScaleBaseSize = new Size(5, 15);
            this.BackColor = SystemColors.Window;
            this.CancelButton = this.ui_cancelButton;
            this.ClientSize = new Size(795, 473);
            this.Controls.Add(this.ui_noticePanel);
            this.Controls.Add(this.ui_helpButton);
            this.Controls.Add(this.ui_cancelButton);
            this.Controls.Add(this.ui_okButton);
            this.Controls.Add(this.ui_configuredSignalsGroupBox);
            this.Controls.Add(this.ui_signalInformationGroupBox);
            this.Font = new Font("Segoe UI", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SignalConfigurationView";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Configure Signals";
            this.KeyDown += new KeyEventHandler(this.SignalConfigurationView_KeyDown);
            this.Layout += new LayoutEventHandler(this.SignalConfigurationView_Layout);
            this.ui_configuredSignalsGroupBox.ResumeLayout(false);
            this.ui_signalInformationGroupBox.ResumeLayout(false);
            this.ui_signalGraphSettingsGroupBox.ResumeLayout(false);
            this.ui_signalGraphSettingsGroupBox.PerformLayout();
            this.ui_singleGraphViewSettingsGroupBox.ResumeLayout(false);
            this.ui_singleGraphViewSettingsGroupBox.PerformLayout();
            this.ui_signalDataSettingsGroupBox.ResumeLayout(false);
            this.ui_signalDataSettingsGroupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ui_dataValidityTimeUpDown)).EndInit();
            this.ui_noticePanel.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion
    }
}
