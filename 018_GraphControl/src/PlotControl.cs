/*
 * Shows decoded CAN signals on one Iocomp Plot, either stacked in a single view or split into a
 * scrollable multi view, with a legend grid beside it. Frames arrive through SendCANFrame, which
 * looks up the configured signals of each frame's message in a cache, keeps matching frames in a
 * fixed ring buffer and adds decoded values to the graph component; a 200 ms timer later copies
 * current, minimum and maximum values into the legend. The signal list is edited in
 * SignalConfigurationView through delegates and comes back through UpdateSignalList, which
 * rebuilds graph components and legend rows. The graph can be printed, saved, copied, exported as
 * CSV from plot points or written to ASCII/BLF logs from the buffer on a background worker, and
 * its state round-trips through the XML configuration.
 */
namespace GraphControl {
    using CANLib;

    using CanCommon;

    using ConfigurationXMLParser;

    using ConfXMLFileDef;

    using DBCReader;

    using Iocomp.Classes;
    using Iocomp.Instrumentation.Plotting;

    using LogWrapper;

    using NSDataPresenter;

    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.Drawing.Printing;
    using System.Globalization;
    using System.Linq;
    using System.Windows.Forms;
    using System.Windows.Forms.VisualStyles;

    public partial class PlotControl: UserControl, ICANDataGUIInterface {
        public delegate void AddRemoveHandler(object sender, EventArgs e);
        public delegate void StatusBarIndoHandler(object sender, EventArgs e);
        public delegate void AssociateDBHandler(object sender, EventArgs e);

        /// <summary>
        /// Pairs a database signal with the key DBCSignal.GetUniqueKey builds for it, so each
        /// decoded frame can be matched against configured signals by string comparison; lists of
        /// these are what _databaseSignalCache stores per message.
        /// </summary>
        private struct ExtendedSignalObject {
            public DBCReader.CSignalObject SignalObject;
            public string SignalUniqueIdentifier;
        }

        /// <summary>
        /// The numeric values are saved as VIEWSTATE in the configuration and cast back on load,
        /// and the names form the suffix of data cursor names, e.g. "key.Single" and "key.Multi".
        /// </summary>
        public enum ViewState {
            Single = 0,
            Multi = 1,
        }

        /// <summary>
        /// Raised by CopySignalsFromThisViewEvent, with this control as sender, when the
        /// configuration dialog asks to copy signals to another control.
        /// </summary>
        public event CopySignalsDelegate NewCopySignalsEvent;
        public event NewCanMsgDelegate NewCanFrameToSendEvent;
        public event RequireChipStateDelegate RequireChipStateEvent;

        /// <summary>
        /// Capacity of the frame ring buffer, in frames. It also serves as the final progress value
        /// that closes the export progress dialog, since every ProgressBarMax set in this control
        /// is at most _bufferMaxSize - 1.
        /// </summary>
        static int _bufferMaxSize = 500000;

        static readonly Color _disabledCheckBoxBackColor = ColorTranslator.FromHtml("#F2F2F2"); //Color for disabled checkbox box in header

        /// <summary>
        /// Last plotted frame time per signal key; SendCANFrame plots a value only when its time is
        /// later than the stored one, and ResetTimeStamp empties this when the bus goes on.
        /// </summary>
        readonly Dictionary<string, double> _previousTimeStamp = new Dictionary<string, double>();

        private ProgressDialogue _progressDialogue;
        /// <summary>
        /// Both dialogs are created once with the control and reused for every ShowDialog call, so
        /// their state carries over between openings.
        /// </summary>
        private SignalConfigurationView _signalConfigurationView = new SignalConfigurationView(SignalConfigurationView.SourceView.GraphView);
        private ExportGraphDataForm _exportGraphDataView = new ExportGraphDataForm();
        private DBCMessageLogger.FileLogger _logger = new DBCMessageLogger.FileLogger();
        private ConfXMLFileDef.LoggingSettings _logSettings;

        /// <summary>
        /// The order of this list is the order in which graph components are added and single-view
        /// dock orders are set; the legend sorts its own rows by name, so row indexes and list
        /// indexes can differ.
        /// </summary>
        private List<DBCSignal> _configuredSignalList = new List<DBCSignal>(); // Signals that gets transmitted to signal configuration view.

        /// <summary>
        /// AddLineToBuffer writes at _bufferPointer and wraps to 0, after which _isBufferFull marks
        /// that the oldest frame sits at _bufferPointer; before the first wrap, the stored frames
        /// are at indexes 0 to _bufferPointer - 1.
        /// </summary>
        private CanMessageData[] _canMessageBuffer = new CanMessageData[_bufferMaxSize];

        /// <summary>
        /// Key is the CAN id text followed by the software channel text, value the configured
        /// signals of that message. An empty list is stored too, so later frames of an unconfigured
        /// message skip the database lookup. Access is inside lock(this), and each replacement of
        /// the signal list clears it.
        /// </summary>
        private Dictionary<string, List<ExtendedSignalObject>> _databaseSignalCache = new Dictionary<string, List<ExtendedSignalObject>>();

        /// <summary>
        /// Set by the host through SetAvailableChannels and handed to the configuration dialog when
        /// it asks; null until the host sets it.
        /// </summary>
        private string[] _availableChannels;
        private ViewState _currentViewState;
        private int _bufferPointer;
        private bool _isBufferFull;
        private DataPresenterPhysical _dataPresenter = new DataPresenterPhysical();
        private string _controlName = "Graph";
        private System.Windows.Forms.Timer _timer;

        /// <summary>
        /// Target multi-view index for the visible-signal menus, which label each entry with the
        /// index plus one. The default MAX_SIGNAL_COUNT - 1 maps to the last entry in
        /// CheckSignalAmountVisibleInMenus. Resizing may apply a smaller amount but keeps this
        /// target.
        /// </summary>
        private int _targetMultiViewScrollSize = SignalConfigurationView.MAX_SIGNAL_COUNT - 1;

        /// <summary>
        /// Snapshot made by CopyGraphToBitmap and shared by printing, PNG saving and clipboard
        /// copy; PrintDocument_PrintPage draws it, so the print button takes a new snapshot before
        /// opening the preview.
        /// </summary>
        private Bitmap _graphMemoryImage;
        /// <summary>
        /// Current widths of the seven legend columns in grid order; their sum decides how wide the
        /// legend panel grows. It is null until InitializeGraphComponents runs, which is why the
        /// grid size handlers test it.
        /// </summary>
        private List<int> _legendColumnWidths;
        /// <summary>
        /// Legend panel width recorded on each splitter move and saved as LEGENDWIDTH; it stays 0
        /// if the splitter is not moved during the session.
        /// </summary>
        private int _panel2Width;
        /// <summary>
        /// Legend width in pixels restored by ClearData and by an empty signal list; for an
        /// 802-pixel container the splitter lands at 348.
        /// </summary>
        private const int _defaultPanel2Width = 454;
        private const int _checkBoxSize = 16; //header checkbox uses a fixed size

        //Gridview column indexes
        private const int _showHideColumnIndex = 0;
        /// <summary>
        /// Column indexes follow the order the columns are added to the grid: 0 show/hide, 1 color,
        /// 2 name, 3 data cursor, 4 value, 5 min, 6 max. Index 2 has no constant and is reached as
        /// _valueColumnIndex - 2.
        /// </summary>
        private const int _colorColumnIndex = 1;
        private const int _dataCursorColumnIndex = 3;
        private const int _valueColumnIndex = 4;
        private const int _minColumnIndex = 5;
        private const int _maxColumnIndex = 6;
        /// <summary>
        /// Must equal the Name given to the data cursor column; cells are looked up by this name in
        /// SetDataCursorCellEnabled and InvalidateDataCursorCell.
        /// </summary>
        private const string _dataCursorColumnName = "ui_legendColumnDataCursor";

        /// <summary>
        /// _graphComponent holds one component per configured signal. The two empty components draw
        /// placeholder axes when no signal is configured, one per view state, and UpdateUi shows
        /// the one for the current view. All three share ui_graphViewPlotComponent.
        /// </summary>
        private GraphComponent _graphComponent;
        private GraphComponent _emptySingleGraphComponent;
        private GraphComponent _emptyMultiGraphComponent;

        private Image _collapsedImg = Properties.Resources.right_panel_collapsed_24x24;
        private Image _expandedImg = Properties.Resources.right_panel_expanded_24x24;
        private Image _showHideSignalImg = Properties.Resources.icon_showHideSignal_20x20;
        private Image _dataCursorsImg = Properties.Resources.icon_datacursors_20x20;

        /// <summary>
        /// Top-level "&amp;Graph" menu handed to the host by GetContextMenu. The plot's context
        /// menu holds clones of the same five items, so index-based state changes are made to both
        /// menus side by side.
        /// </summary>
        private MenuItem _graphMenu;


        #region Public methods

        /// <summary>
        /// Constructor for graph object
        /// </summary>
        public PlotControl() {
            // Order matters: controls must exist before events are wired, SetGraphViewMenuItems
            // fills the menus that the plot's SizeChanged handler indexes into, and the graph
            // components must exist before UpdateUi reads _graphComponent.
            InitializeComponent();

            SetDelegetesAndEvents();

            SetGraphViewMenuItems();
            SetPrintPreviewMenuItems();

            InitializeGraphComponents();

            UpdateUi();

            InitializeGraphLegend();
        }

        /// <summary>
        /// Gives the legend panel the legend context menu, enables double buffering on the grid and
        /// creates the 200 ms legend timer; the timer is started and stopped by
        /// SetCtrlOnOffBusState.
        /// </summary>
        private void InitializeGraphLegend() {
            ui_plotSplitContainer.Panel2.ContextMenu = ui_legendContextMenuStrip;

            ui_legendGridView.DoubleBuffered(true);

            _timer = new System.Windows.Forms.Timer();
            _timer.Interval = 200;
            _timer.Tick += new EventHandler(Timer_Tick);
        }

        /// <summary>
        /// The configuration and export dialogs call back through these delegates to read the
        /// signal list and channels, write back the edited list and move the X axis.
        /// </summary>
        private void SetDelegetesAndEvents() {
            _signalConfigurationView.GetSignalListFromParent = new SignalConfigurationView.GetSignalListDelegate(GetSignalList);
            _signalConfigurationView.GetAvailableChannelsFromParent = new SignalConfigurationView.GetAvailableChannelsDelegate(GetAvailableChannels);
            _signalConfigurationView.UpdateParentSignalList = new SignalConfigurationView.UpdateParenSignalListDelegate(UpdateSignalList);
            _exportGraphDataView.UpdateXaxis = new ExportGraphDataForm.UpdateXaxisDelegate(ExportGraphDataUpdateXaxis);

            _signalConfigurationView.CopySignalsEvent += CopySignalsFromThisViewEvent;

            ui_graphViewPlotComponent.PropertyChanged += Ui_graphViewPlotComponent_PropertyChanged;
            ui_graphViewPlotComponent.SizeChanged += Ui_graphViewPlotComponent_SizeChanged;
        }

        /// <summary>
        /// Builds the five-item Graph menu and its visible-signal submenu. Entry i stores the
        /// amount 4 + 5i and is labelled with that amount plus one, so entries read 5, 10, 15 and
        /// so on, MAX_SIGNAL_COUNT / 5 of them; the toolbar drop-down gets matching items. Enabled
        /// and Visible use _currentViewState, which is still Single during construction.
        /// </summary>
        private void SetGraphViewMenuItems() {
            MenuItem[] menuItems = new MenuItem[5];

            int[] menuItemRangeList = new int[SignalConfigurationView.MAX_SIGNAL_COUNT / 5];
            EventHandler[] menuItemEvnetHandler = new EventHandler[menuItemRangeList.Length];

            for(int itemIndex = 0; itemIndex <= menuItemRangeList.Length - 1; itemIndex++) {
                menuItemRangeList[itemIndex] = 4 + (5 * itemIndex);
            }

            menuItems[0] = new MenuItem("Configure Signals...", OpenSignalConfigurationView);
            menuItems[1] = new MenuItem("Open single graph view", ui_singleViewButton_Click) {
                Enabled = _currentViewState == ViewState.Multi
            };
            menuItems[2] = new MenuItem("Open multi graph view", ui_multiViewButton_Click) {
                Enabled = _currentViewState == ViewState.Single
            };
            menuItems[3] = new MenuItem("Multi-view visible signals") {
                Visible = _currentViewState == ViewState.Multi
            };
            menuItems[4] = new MenuItem("Clear data", ui_clearDataButton_Click);

            for(int itemIndex = 0; itemIndex <= menuItemEvnetHandler.Length - 1; itemIndex++) { //Event handlers do not work if using counter by reference, therefore it must be initialized outside loop body.
                int visibleSignalCount = menuItemRangeList[itemIndex];
                menuItemEvnetHandler[itemIndex] = (sender, e) => { ui_setSignalAmountVisibleMultiView(sender, e, visibleSignalCount); };
                // The menu item and the toolbar item for the same count share one handler
                // delegate, so either click calls ui_setSignalAmountVisibleMultiView with the same
                // amount.
                menuItems[3].MenuItems.Add(new MenuItem(string.Format("{0}", visibleSignalCount + 1), menuItemEvnetHandler[itemIndex]) {
                    Checked = _targetMultiViewScrollSize == visibleSignalCount
                });

                ui_targetVisibleSignalsMultiViewButton.DropDownItems.Add(new ToolStripMenuItem(string.Format("{0}", visibleSignalCount + 1), null, menuItemEvnetHandler[itemIndex]) {
                    Checked = _targetMultiViewScrollSize == visibleSignalCount,
                    ImageScaling = ToolStripItemImageScaling.None
                });
            }

            _graphMenu = new MenuItem("&Graph");
            _graphMenu.MenuItems.AddRange(menuItems);

            // CloneMenu puts a copy of each item in the plot's context menu, so the plot menu and
            // _graphMenu are separate objects whose states SetViewSate and
            // CheckSignalAmountVisibleInMenus update side by side.
            foreach(MenuItem menuItem in menuItems) {
                ui_plotContextMenuStrip.MenuItems.Add(menuItem.CloneMenu());
            }
        }

        private void SetPrintPreviewMenuItems() {
            // Relies on the preview dialog's own layout: its tool strip, and item 1 on it is the
            // zoom button. Only zoom is kept. Print and printer settings replace the rest. A
            // dialog built without a tool strip (Mono's has a ToolBar) keeps its own buttons.
            ToolStrip toolStrip = PrintPreviewDialog.Controls.OfType<ToolStrip>().FirstOrDefault();
            if(toolStrip == null) {
                return;
            }

            ToolStripItem zoomMenuItem = toolStrip.Items[1];
            zoomMenuItem.Text = "Zoom";
            zoomMenuItem.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;

            toolStrip.Items.Clear();
            toolStrip.Items.Add(new ToolStripMenuItem("Print", Properties.Resources.icon_print_24_24, ui_printPreviewPrintMenuItem_Click));
            toolStrip.Items.Add(new ToolStripMenuItem("Printer Settings", Properties.Resources.icon_settings_24x24, ui_printPreviewPrinterSettingsMenuItem_Click));
            toolStrip.Items.Add(zoomMenuItem);
        }

        /// <summary>
        /// Creates the three graph components, sets data-cursor mouse mode for Single view, wires
        /// the worker to run whatever Action is passed to RunWorkerAsync, records legend column
        /// widths and prepares the multi-view scrollbar.
        /// </summary>
        private void InitializeGraphComponents() {
            _graphComponent = new GraphComponent(ui_graphViewPlotComponent, "GraphComponent");
            _emptySingleGraphComponent = new GraphComponent(ui_graphViewPlotComponent, "DummySingleGraphComponent");
            _emptyMultiGraphComponent = new GraphComponent(ui_graphViewPlotComponent, "DummyMultiGraphComponent");


            //Signal names must be added to dummy graphComponent objects, otherwise ClearData() method will not work.
            DBCSignal temp = new DBCSignal();

            temp.SignalUniqueIdentifier = "SingleGraphComponent";
            _emptySingleGraphComponent.AddSignalComponent(temp, ViewState.Single);

            temp.SignalUniqueIdentifier = "MultiGraphComponent";
            _emptyMultiGraphComponent.AddSignalComponent(temp, ViewState.Multi);

            // _currentViewState still holds its default Single here, so the plot starts in
            // data-cursor mode and the visible-signals drop-down starts disabled.
            if(_currentViewState == ViewState.Single) {
                ui_graphViewPlotComponent.ToolBarAdapter.DataViewMouseMode = Iocomp.Types.PlotDataViewMouseMode.DataCursors;

                ui_targetVisibleSignalsMultiViewButton.Enabled = false;
            }

            // DoWork runs on a thread-pool thread, so ExportChannelDataToLog runs off the UI
            // thread and reports back through ReportProgress, whose handler runs on the UI thread.
            _generateLogBackgroundWorker.DoWork += delegate (object sender, DoWorkEventArgs args) {
                (args.Argument as Action).Invoke();
            };

            _legendColumnWidths = new List<int>();
            UpdateLegendColumnSizeList();

            InitializeMultiViewScrollBar();
        }

        /// <summary>
        /// Used after loading a configuration: adds a component per signal with click handlers that
        /// select the matching legend row, sets single-view dock order from list order, ticks the
        /// menu entry for the target and refreshes visibility and gridlines.
        /// </summary>
        private void InitializeSignalGraphComponents() {
            foreach(DBCSignal signal in _configuredSignalList) {
                _graphComponent.AddSignalComponent(signal, _currentViewState, Yaxis_Click, Datacursor_Click);
            }

            if(_currentViewState == ViewState.Single) {
                _graphComponent.SetSignalComponentDockOrders(_configuredSignalList);
            }

            CheckSignalAmountVisibleInMenus(_targetMultiViewScrollSize);
            UpdateUi();
            _graphComponent.SetYAxisGridlines(_currentViewState);
        }

        /// <summary>
        /// LargeChange is the page size plus one, the number of signal rows a multi-view page
        /// shows; the plot's mouse wheel handler is wired here once.
        /// </summary>
        private void InitializeMultiViewScrollBar() {
            ui_MultiViewScrollBar.Minimum = 0;
            ui_MultiViewScrollBar.Value = 0;
            ui_MultiViewScrollBar.LargeChange = GraphComponentPropertySetter.MULTI_VIEW_SCROLL_SIZE + 1;

            SetScrollbarVisible();

            ui_graphViewPlotComponent.MouseWheel += new MouseEventHandler(Ui_graphViewPlotComponent_MouseWheel);
        }

        /// <summary>
        /// Syncs the view buttons with _currentViewState and decides what the plot shows. With no
        /// signals, every signal component is hidden and the empty component for the current view
        /// is shown; otherwise the empties are hidden and the signals are shown. It ends by
        /// resizing the plot around the scrollbar.
        /// </summary>
        private void UpdateUi() {
            switch(_currentViewState) {
            case ViewState.Single:
                ui_singleViewButton.Checked = true;
                ui_singleViewButton.Enabled = false;

                ui_multiViewButton.Checked = false;
                ui_multiViewButton.Enabled = true;
                break;

            case ViewState.Multi:
                ui_singleViewButton.Checked = false;
                ui_singleViewButton.Enabled = true;

                ui_multiViewButton.Checked = true;
                ui_multiViewButton.Enabled = false;
                break;
            }

            if(_configuredSignalList.Count == 0) {
                ui_panelCollapsedExpandedButton.Enabled = false;

                _graphComponent.SetVisibility(false, _configuredSignalList);
                _graphComponent.SetVisibility(false, _configuredSignalList, 0);

                if(_currentViewState == ViewState.Single) {
                    _emptyMultiGraphComponent.SetVisibility(false, null, 0);
                    _emptySingleGraphComponent.SetVisibility(true, null);
                } else {
                    _emptySingleGraphComponent.SetVisibility(false, null);
                    _emptyMultiGraphComponent.SetVisibility(true, null, 0);
                }
            } else {
                ui_panelCollapsedExpandedButton.Enabled = true;

                _emptySingleGraphComponent.SetVisibility(false, null);
                _emptyMultiGraphComponent.SetVisibility(false, null, 0);

                if(_currentViewState == ViewState.Single) {
                    _graphComponent.SetVisibility(true, _configuredSignalList);
                } else {
                    // The scrollbar's Value is the index of the first shown signal in multi view,
                    // so each scroll step changes which signals SetVisibility shows.
                    _graphComponent.SetVisibility(true, _configuredSignalList, ui_MultiViewScrollBar.Value);
                }
            }

            SetScrollbarVisible();
        }

        /// <summary>
        /// The scrollbar appears only when more signals are visible than fit on one page. Its
        /// Maximum is the visible count minus 1. With LargeChange at size + 1, the user can reach
        /// count - size - 1. For example, 12 visible signals with size 4 give Maximum 11,
        /// LargeChange 5 and a last start of 7, which shows signals 7 to 11. The plot's width is
        /// taken from the panel's bounds, which Mono keeps while the panel is hidden (its Width
        /// reads 0 then, as on a tab page not shown, and left the plot 0 wide).
        /// </summary>
        private void SetScrollbarVisible() {
            if(_currentViewState == ViewState.Multi) {
                // The limit is page size plus one; with size 4, up to 5 visible signals fit
                // without a scrollbar and Maximum is set to 0.
                if(_graphComponent.CountVisibleInMultiview(_configuredSignalList) <= GraphComponentPropertySetter.MULTI_VIEW_SCROLL_SIZE + 1) {
                    ui_MultiViewScrollBar.Maximum = 0;
                    ui_MultiViewScrollBar.Visible = false;

                    ui_graphViewPlotComponent.Width = (ui_plotSplitContainer.Panel1.Bounds.Width) - 7;
                } else {
                    ui_MultiViewScrollBar.Visible = false;
                    ui_MultiViewScrollBar.Visible = true;

                    ui_graphViewPlotComponent.Width = (ui_plotSplitContainer.Panel1.Bounds.Width - ui_MultiViewScrollBar.Width) - 7;

                    ui_MultiViewScrollBar.Maximum = _graphComponent.CountVisibleInMultiview(_configuredSignalList) - 1;
                }
            } else {
                ui_MultiViewScrollBar.Visible = false;
                ui_graphViewPlotComponent.Width = (ui_plotSplitContainer.Panel1.Bounds.Width) - 7;
            }
        }

        private void UpdateLegendColumnSizeList() {
            _legendColumnWidths.Clear();

            foreach(DataGridViewColumn column in ui_legendGridView.Columns) {
                _legendColumnWidths.Add(column.Width);
            }
        }

        /// <summary>
        /// Fills a listview with all the signals from the list
        /// </summary>
        private void PopulateLegendListView() {
            // Rebuilds all rows from _configuredSignalList for the current view. Each row's Tag is
            // the signal's unique key, which later lookups between rows, plot channels, Y axes and
            // data cursors compare against. Value, Min and Max start as "- -" until Timer_Tick
            // fills them.
            ui_legendGridView.Rows.Clear();

            bool isSingleGraph = _currentViewState == ViewState.Single;

            foreach(DBCSignal signal in _configuredSignalList) {
                bool showSignal = isSingleGraph ? signal.VisibleInSingleGraphView : signal.VisibleInMultiGraphView;
                bool showDatacursor = _graphComponent.DatacursorVisible(signal, _currentViewState);

                int rowId = ui_legendGridView.Rows.Add();
                DataGridViewRow slot = ui_legendGridView.Rows[rowId];

                // A short name "Speed" with unit "km/h" gives "Speed [km/h]"; the selection
                // handler later takes the first space-separated word of this text.
                string signalName = String.IsNullOrEmpty(signal.strUnit) ? signal.SignalShortName : signal.SignalShortName + " [" + signal.strUnit + "]";

                slot.SetValues(showSignal, "", signalName, showDatacursor, "- -", "- -", "- -");

                slot.Cells[_colorColumnIndex].Style.BackColor = signal.SignalColor;
                slot.Cells[_colorColumnIndex].Style.SelectionBackColor = signal.SignalColor;

                // A hidden signal gets an unchecked, read-only cursor cell, which
                // PaintDisabledCheckBox draws as a disabled box.
                if(!showSignal) {
                    slot.Cells[_dataCursorColumnIndex].ReadOnly = true;
                    slot.Cells[_dataCursorColumnIndex].Value = false;
                }

                slot.Tag = signal.SignalUniqueIdentifier;
            }
            //Sort all rows by name
            ui_legendGridView.Sort(ui_legendGridView.Columns[_valueColumnIndex - 2], ListSortDirection.Ascending);
        }

        /// <summary>
        /// Finds each signal's row by Tag and writes its cursor's visibility into the cursor
        /// column, committing with EndEdit; used after show/hide-all and reset-all act on the
        /// graph.
        /// </summary>
        private void UpdateLegendDataCursorValue() {
            foreach(DBCSignal signal in _configuredSignalList) {
                bool showDatacursor = _graphComponent.DatacursorVisible(signal, _currentViewState);
                DataGridViewRow row = ui_legendGridView.Rows.Cast<DataGridViewRow>().FirstOrDefault(r => r.Tag?.ToString() == signal.SignalUniqueIdentifier); //Get row from tag

                if(row != null) {
                    ui_legendGridView[_dataCursorColumnIndex, row.Index].Value = showDatacursor;
                    ui_legendGridView.EndEdit();
                }
            }
        }

        /// <summary>
        /// Reconciles graph components with the signal list by unique key: components with no
        /// signal are removed, signals with no component get one, and then every component takes
        /// its signal's current properties for the current view.
        /// </summary>
        private void UpdateGraphComponents() {
            //Removes redundant graphComponents from gridview.
            List<string> configuredSignalIdentifier = new List<string>();

            foreach(DBCSignal signal in _configuredSignalList) {
                configuredSignalIdentifier.Add(signal.SignalUniqueIdentifier);
            }

            List<string> graphComponentsIdentifier = new List<string>(); //Reset list to contain updated signals only
            graphComponentsIdentifier = _graphComponent.GetSignalComponentUniqueIdentifiers();

            foreach(var unmatchedComponent in graphComponentsIdentifier.Except(configuredSignalIdentifier).ToList()) {
                _graphComponent.RemoveSignalComponent(unmatchedComponent);
                // Each removal calls UpdateScrollView(false), which moves Value up by one when it
                // is at least 1, keeping the page within the shrinking list.
                UpdateScrollView(false);
            }
            foreach(var unmatchedSignals in configuredSignalIdentifier.Except(graphComponentsIdentifier).ToList()) {
                DBCSignal signal = _configuredSignalList.FirstOrDefault(listItem => {
                    return listItem.SignalUniqueIdentifier == unmatchedSignals;
                });

                _graphComponent.AddSignalComponent(signal, _currentViewState, Yaxis_Click, Datacursor_Click);
            }

            foreach(DBCSignal signal in _configuredSignalList) {
                _graphComponent.UpdateSignalComponentProperties(signal, _currentViewState);
            }

            UpdateUi();
            _graphComponent.SetYAxisGridlines(_currentViewState);
        }

        /// <summary>
        /// Resets to an empty Single view: drops signals and cached lookups, clears the graph,
        /// resets all three X axes, restores the default legend width and resets the visible-signal
        /// target.
        /// </summary>
        public void ClearData() {     /// Clears all the information on the graph and the items in the list
            _configuredSignalList.Clear();
            ui_plotSplitContainer.SplitterDistance = ui_plotSplitContainer.Width - _defaultPanel2Width;

            _graphComponent.Clear();

            _graphComponent.ResetXAxis();
            _emptySingleGraphComponent.ResetXAxis();
            _emptyMultiGraphComponent.ResetXAxis();

            _databaseSignalCache.Clear();

            ui_legendGridView.Rows.Clear();

            // A new MenuItem as sender makes the handler treat this as a menu choice, so the
            // target and menu ticks reset to MAX_SIGNAL_COUNT - 1.
            ui_setSignalAmountVisibleMultiView(new MenuItem(), new EventArgs(), SignalConfigurationView.MAX_SIGNAL_COUNT - 1);
            // SetViewSate does nothing when the view is already Single, so UpdateUi is called
            // after it to refresh the empty view.
            SetViewSate(ViewState.Single);
            UpdateUi();
        }

        /// <summary>
        /// Called from SendCANFrame for frames that carry a configured signal. After the 500000th
        /// frame the pointer returns to 0 and _isBufferFull turns true, so the next frame
        /// overwrites the oldest.
        /// </summary>
        private void AddLineToBuffer(CanMessageData data) {
            _canMessageBuffer[_bufferPointer] = data;

            _bufferPointer++;

            if(_bufferPointer == _bufferMaxSize) {
                _bufferPointer = 0;
                _isBufferFull = true;
            }
        }

        /// <summary>
        /// Nulls every slot, so an export after clearing sees null in slot 0 and falls back to the
        /// axis limits.
        /// </summary>
        private void ClearBuffer() {
            _isBufferFull = false;

            for(int index = 0; index < _canMessageBuffer.Length; index++) {
                _canMessageBuffer[index] = null;
            }

            _bufferPointer = 0;
        }

        /// <summary>
        /// Copies each plot Y axis's Max and Min into the signal whose unique key equals the axis
        /// name, so ranges changed on the plot survive a rebuild; called before opening the
        /// configuration dialog, switching views and saving.
        /// </summary>
        public void SynchronizeYAxes() { // Syncronize max and min Y-axis values to List object
            List<PlotYAxis> yAxisList = _graphComponent.GetSignalComponentYAxes();

            foreach(DBCSignal signal in _configuredSignalList) {
                foreach(PlotYAxis axis in yAxisList) {
                    if(axis.Name.Equals(signal.SignalUniqueIdentifier ?? "")) {
                        signal.YAxisMaximumValue = axis.Max;
                        signal.YAxisMinimumValue = axis.Min;
                    }
                }
            }
        }

        /// <summary>
        /// Picks decimal places from each Y axis's span: above 1000 none, above 10 one, above 1
        /// two, and one more per factor of ten down to 8 places at 0.00001 or less. A span of 50
        /// gets 1 decimal, a span of 0.05 gets 4. Axes in GraphComponent.ExcludedNames are left
        /// alone.
        /// </summary>
        public void ChangeYAxisDecimalAmount() {
            HashSet<string> excludedNames = GraphComponent.ExcludedNames;

            for(int index = 0; index < ui_graphViewPlotComponent.YAxes.Count; index++) {
                if(!excludedNames.Contains(ui_graphViewPlotComponent.YAxes[index].Name)) {

                    double spanValue = ui_graphViewPlotComponent.YAxes[index].Max - ui_graphViewPlotComponent.YAxes[index].Min;

                    if(spanValue > 1000) {
                        ui_graphViewPlotComponent.YAxes[index].ScaleDisplay.TextFormatting.Precision = 0;
                    } else if(spanValue > 10) {
                        ui_graphViewPlotComponent.YAxes[index].ScaleDisplay.TextFormatting.Precision = 1;
                    } else if(spanValue > 1) {
                        ui_graphViewPlotComponent.YAxes[index].ScaleDisplay.TextFormatting.Precision = 2;
                    } else if(spanValue > .1) {
                        ui_graphViewPlotComponent.YAxes[index].ScaleDisplay.TextFormatting.Precision = 3;
                    } else if(spanValue > .01) {
                        ui_graphViewPlotComponent.YAxes[index].ScaleDisplay.TextFormatting.Precision = 4;
                    } else if(spanValue > .001) {
                        ui_graphViewPlotComponent.YAxes[index].ScaleDisplay.TextFormatting.Precision = 5;
                    } else if(spanValue > .0001) {
                        ui_graphViewPlotComponent.YAxes[index].ScaleDisplay.TextFormatting.Precision = 6;
                    } else if(spanValue > .00001) {
                        ui_graphViewPlotComponent.YAxes[index].ScaleDisplay.TextFormatting.Precision = 7;
                    } else {
                        ui_graphViewPlotComponent.YAxes[index].ScaleDisplay.TextFormatting.Precision = 8;
                    }
                }
            }
        }

        /// <summary>
        /// Method that is called when the checbox state is changed
        /// </summary>
        public void LegendCheckboxValueChanged(DataGridViewRow row, bool checkboxState) {
            // Finds the signal by the row's Tag and stores the new visibility for the current view
            // only, so a signal can be shown in one view and hidden in the other. In multi view
            // the scroll position is nudged before UpdateUi so the page follows the changed count.
            foreach(DBCSignal signal in _configuredSignalList) {
                if(signal.SignalUniqueIdentifier == row.Tag.ToString()) {
                    switch(_currentViewState) {
                    case ViewState.Single:
                        signal.VisibleInSingleGraphView = checkboxState;
                        _graphComponent.SetYAxisGridlines(_currentViewState);
                        UpdateUi();
                        _graphComponent.SetYAxisGridlines(_currentViewState);
                        break;

                    case ViewState.Multi:
                        signal.VisibleInMultiGraphView = checkboxState;
                        UpdateScrollView(checkboxState);
                        UpdateUi();
                        break;
                    }
                    break;
                }
            }
        }

        /// <summary>
        /// Method that updates the scroll view for muliview
        /// </summary>
        public void UpdateScrollView(bool moveDown) {
            // Hiding (moveDown false) with Value 3 gives 2. Showing with Value 2, size 4 and
            // Maximum 11 gives 3, since 2 + 4 < 11; with Value 7 it stays, since 11 is not less
            // than 11.
            if(ui_MultiViewScrollBar.Value >= 1 && moveDown == false) {
                ui_MultiViewScrollBar.Value -= 1;
            } else if(ui_MultiViewScrollBar.Value + GraphComponentPropertySetter.MULTI_VIEW_SCROLL_SIZE < ui_MultiViewScrollBar.Maximum) {
                if(moveDown) {
                    ui_MultiViewScrollBar.Value += 1;
                }
            }
        }

        /// <summary>
        /// Maps an amount back to its submenu index as (amount + 1) / 5 - 1, so 4 maps to 0 and 19
        /// to 3; amounts of the form 4 + 5i map exactly to their own entry. Every entry in the
        /// three menus is unchecked, then that one is checked.
        /// </summary>
        private void CheckSignalAmountVisibleInMenus(int amount) {
            int itemIndex = (amount + 1) / 5 - 1;

            for(int subMenuIndex = 0; subMenuIndex <= (SignalConfigurationView.MAX_SIGNAL_COUNT / 5) - 1; subMenuIndex++) {
                _graphMenu.MenuItems[3].MenuItems[subMenuIndex].Checked = false;
                ui_plotContextMenuStrip.MenuItems[3].MenuItems[subMenuIndex].Checked = false;
                ((ToolStripMenuItem)ui_targetVisibleSignalsMultiViewButton.DropDownItems[subMenuIndex]).Checked = false;
            }

            _graphMenu.MenuItems[3].MenuItems[itemIndex].Checked = true;
            ui_plotContextMenuStrip.MenuItems[3].MenuItems[itemIndex].Checked = true;
            ((ToolStripMenuItem)ui_targetVisibleSignalsMultiViewButton.DropDownItems[itemIndex]).Checked = true;
        }

        #endregion

        #region Common methods

        /// <summary>
        /// Method for converting graph to bitmap.
        /// </summary>
        private void CopyGraphToBitmap() {
            // Draws the whole split container, including the legend when it is expanded, into a
            // new bitmap. Grid lines are one step thicker during the capture and are set back to
            // GRIDLINE_THICKNESS right after; single view uses the channels' axis grid lines,
            // multi view the annotation lines.
            Graphics g = ui_plotSplitContainer.CreateGraphics();
            Rectangle rectangle = new Rectangle(0, 0, ui_plotSplitContainer.Width, ui_plotSplitContainer.Height);
            _graphMemoryImage = new Bitmap(rectangle.Width, rectangle.Height, g);

            if(_currentViewState == ViewState.Single) {
                foreach(PlotChannelTrace channel in ui_graphViewPlotComponent.Channels) {
                    channel.YAxis.GridLines.Major.Thickness = GraphComponentPropertySetter.GRIDLINE_THICKNESS + 1;
                    channel.XAxis.GridLines.Major.Thickness = GraphComponentPropertySetter.GRIDLINE_THICKNESS + 1;
                }
            } else {
                foreach(PlotAnnotationLine line in ui_graphViewPlotComponent.Annotations) {
                    line.Pen.Thickness = GraphComponentPropertySetter.GRIDLINE_THICKNESS + 1;
                }
            }

            ui_plotSplitContainer.DrawToBitmap(_graphMemoryImage, rectangle);

            if(_currentViewState == ViewState.Single) {
                foreach(PlotChannelTrace channel in ui_graphViewPlotComponent.Channels) {
                    channel.YAxis.GridLines.Major.Thickness = GraphComponentPropertySetter.GRIDLINE_THICKNESS;
                    channel.XAxis.GridLines.Major.Thickness = GraphComponentPropertySetter.GRIDLINE_THICKNESS;
                }
            } else {
                foreach(PlotAnnotationLine line in ui_graphViewPlotComponent.Annotations) {
                    line.Pen.Thickness = GraphComponentPropertySetter.GRIDLINE_THICKNESS;
                }
            }
        }

        /// <summary>
        /// Toggles collapse state for legend panel.
        /// </summary>
        private void TogglePanelCollapsedState() {
            // Inverts the current collapsed flag: a collapsed legend opens with tooltip "Collapse"
            // and the collapsed icon, and an open one closes with tooltip "Expand" and the
            // expanded icon.
            var isExpanded = ui_plotSplitContainer.Panel2Collapsed;
            SetPanelState(!isExpanded, isExpanded ? "Collapse" : "Expand", isExpanded ? _collapsedImg : _expandedImg);
            UpdateButtonMargin();
        }

        /// <summary>
        /// Swaps which right-aligned separator is shown, and hides the show/hide-all cursors button
        /// with its separator while the legend is collapsed.
        /// </summary>
        private void SetPanelState(bool collapsed, string tooltip, Image image) {
            ui_plotSplitContainer.Panel2Collapsed = collapsed;
            toolStripSeparator4.Visible = collapsed;
            toolStripSeparator5.Visible = !collapsed;
            ui_panelCollapsedExpandedButton.Image = image;
            ui_panelCollapsedExpandedButton.ToolTipText = tooltip;
            ui_datacursorsButton.Visible = !collapsed;
            toolStripSeparator7.Visible = !collapsed;
        }

        /// <summary>
        /// Updates the right margin witdh for visibility iterration button.
        /// </summary>
        private void UpdateButtonMargin() {
            // Pads the right margin of toolStripSeparator5 by the legend panel's width less the
            // cursors button and its separator; a 454-pixel panel, 28-pixel button and 6-pixel
            // separator give 420.
            int width = ui_plotSplitContainer.Panel2.Width - ui_datacursorsButton.Width - toolStripSeparator7.Width;

            toolStripSeparator5.Margin = new Padding(0, 1, width, 2);
        }

        /// <summary>
        /// Pauses tracking, clamps the X axis to the time range held in the buffer snapshot and
        /// passes both ranges to the export form. The newest frame is at (pointer + length - 1) %
        /// length and the oldest at the pointer when full, else at index 0. Example: frames from
        /// 12.3 s to 47.8 s give bounds 12 and 48; an axis showing 10 to 30 becomes Min 12, Span
        /// 18, and the form gets 12, 30, 12, 48.
        /// </summary>
        private void SetValuesToExportGraphData(PlotXAxis xaxis, CanMessageData[] tempBuffer, int tempBufferPointer, bool isTempBufferFull) {
            ui_trackingPauseButton.PerformClick();

            // An axis ending at or below 1 is reset to start at 0 with the default span before
            // clamping.
            if(xaxis.Max <= 1) {
                xaxis.Min = 0;
                xaxis.Span = GraphComponentPropertySetter.DEFAULT_X_AXIS_SPAN;
            }

            xaxis.Min = Math.Max(xaxis.Min, 0);

            double upperBound = xaxis.Max;
            double lowerBound = xaxis.Min;

            // An empty buffer has null in slot 0, so the bounds stay at the axis limits.
            if(tempBuffer.First() != null) {
                upperBound = Math.Ceiling(tempBuffer[(tempBufferPointer + tempBuffer.Length - 1) % tempBuffer.Length].Time);

                if(isTempBufferFull) {
                    lowerBound = Math.Floor(tempBuffer[tempBufferPointer].Time);
                } else {
                    lowerBound = Math.Floor(tempBuffer.First().Time);
                }
            }

            double xAxisMin = Math.Max(lowerBound, xaxis.Min);
            double xAxisMax = upperBound;

            // When the axis ends before the oldest buffered frame, xAxisMax stays at the newest
            // frame time instead of the axis end.
            if(xaxis.Max >= lowerBound) {
                xAxisMax = Math.Min(upperBound, xaxis.Max);
            }

            xaxis.Min = Math.Floor(xAxisMin);
            xaxis.Span = Math.Ceiling(xAxisMax - xAxisMin);

            _exportGraphDataView.SetValuesFromGraph((int)xAxisMin, (int)xAxisMax, (int)lowerBound, (int)upperBound);
        }

        /// <summary>
        /// For each channel with points, copies the points from the index nearest min to the index
        /// nearest max into a same-named channel of a detached Plot, so SaveDataToFile writes only
        /// the chosen range. The caller disposes the returned Plot.
        /// </summary>
        private Plot FormatChannelDataToCSV(double min, double max) {
            Plot dummyXYChart = new Plot();

            foreach(PlotChannelTrace originalChannel in ui_graphViewPlotComponent.Channels) {
                if(originalChannel.Count == 0) {
                    continue;
                }

                PlotChannelTrace channel = new PlotChannelTrace {
                    Name = originalChannel.Name
                };

                int firstIndex = originalChannel.CalculateXValueNearestIndex(min);
                int lastIndex = originalChannel.CalculateXValueNearestIndex(max);


                for(int i = firstIndex; i <= lastIndex; i++) {
                    channel.AddXY(originalChannel[i].X, originalChannel[i].Y);
                }

                dummyXYChart.Channels.Add(channel);
            }

            return dummyXYChart;
        }

        /// <summary>
        /// Runs on the worker thread. Opens the log through the native CML_OpenFile with logType
        /// (the export mode, 1 for ASCII or 3 for BLF) and flags 2, or 10 when BLF compression is
        /// chosen, then writes buffered frames with time from min up to but not including max,
        /// oldest first: from the pointer to the end when the buffer has wrapped, then from 0 up to
        /// the pointer.
        /// </summary>
        private void ExportChannelDataToLog(double min, double max, string path, CanMessageData[] buffer, int bufferPointer, bool isBufferFull, int logType) {
            _logSettings = new ConfXMLFileDef.LoggingSettings(path);
            _logSettings.UseDatabase = true;
            _logSettings.MessageNamesInClearText = _exportGraphDataView.LogSettings.MessageNamesInClearText;
            _logSettings.SignalsInClearText = _exportGraphDataView.LogSettings.SignalsInClearText;

            const int BLF_COMPRESS = 8;
            var blfDefaultLogSettings = 2;
            var blfWithCompression = blfDefaultLogSettings + (_exportGraphDataView.LogSettings.CompressLogDataBLF ? BLF_COMPRESS : 0);

            // The native call takes the name with its terminating NUL.
            _logSettings.Handle = LogWrapper.CML_OpenFile((path + "\0").ToCharArray(), logType, blfWithCompression);

            if(isBufferFull) {
                for(int i = bufferPointer; i <= buffer.Length - 1; i++) {
                    CanMessageData message = buffer[i];

                    // Frames are stored in arrival order, so the first frame at or past max ends
                    // this loop; cancellation from the progress dialog is checked on each frame.
                    if(message.Time >= max || _generateLogBackgroundWorker.CancellationPending) {
                        break;
                    } else if(message.Time >= min) {
                        _logger.LogMessage(message, _logSettings);
                        // The progress value is the buffer index, reported every 1000 indexes and
                        // compared in the handler against the ProgressBarMax set from the same
                        // snapshot.
                        if(i % 1000 == 0) {
                            _generateLogBackgroundWorker.ReportProgress(i);
                        }
                    }
                }
            }

            for(int i = 0; i <= bufferPointer - 1; i++) {
                CanMessageData message = buffer[i];

                if(message.Time >= max || _generateLogBackgroundWorker.CancellationPending) {
                    break;
                } else if(message.Time >= min) {
                    _logger.LogMessage(message, _logSettings);
                    if(i % 1000 == 0) {
                        _generateLogBackgroundWorker.ReportProgress(i);
                    }
                }
            }

            // Reporting _bufferMaxSize exceeds every ProgressBarMax, which makes the
            // ProgressChanged handler close the dialog; then the native file handle is closed.
            _generateLogBackgroundWorker.ReportProgress(_bufferMaxSize);
            LogWrapper.CML_CloseFile(_logSettings.Handle);
        }

        #endregion

        #region Event handlers for common events

        /// <summary>
        /// In multi view, unless the X axis has focus, one wheel notch (Delta equal to
        /// MouseWheelScrollDelta) moves the first shown signal by one, rolling forward lowers
        /// Value. The move is skipped when it would leave the range 0 to Maximum -
        /// MULTI_VIEW_SCROLL_SIZE; with Maximum 11 and size 4, Value stays within 0 to 7.
        /// </summary>
        private void Ui_graphViewPlotComponent_MouseWheel(object sender, MouseEventArgs e) {
            if(_currentViewState == ViewState.Multi && !_graphComponent.GetXAxis().Focused) {
                int scrollChange = e.Delta / SystemInformation.MouseWheelScrollDelta;
                int minScrollPosition = ui_MultiViewScrollBar.Value - scrollChange;
                int maxScrollPosition = ui_MultiViewScrollBar.Maximum - GraphComponentPropertySetter.MULTI_VIEW_SCROLL_SIZE;

                if(ui_MultiViewScrollBar.Minimum <= minScrollPosition && maxScrollPosition >= minScrollPosition) { // If in range, update value.
                    ui_MultiViewScrollBar.Value -= scrollChange;
                }
            }
        }

        /// <summary>
        /// Every scroll step reruns UpdateUi, which shows the signals starting at the new first
        /// index.
        /// </summary>
        private void Ui_MultiViewScrollBar_ValueChanged(object sender, EventArgs e) {
            UpdateUi();
        }

        /// <summary>
        /// Event that determines what scrollable amount is possible when resizing form/control.
        /// </summary>
        private void Ui_graphViewPlotComponent_SizeChanged(object sender, EventArgs e) {
            // Recomputes which visible-signal counts fit: all entries are disabled, then counts
            // are tried from MAX_SIGNAL_COUNT down in steps of 5 and the first with plot height /
            // count of at least 40 pixels enables its entry and all smaller ones. With counts 15
            // and 10 tried in turn, a 420-pixel plot fails at 15 (28 px each) and passes at 10 (42
            // px), giving a limit of 9. If no count fits, the limit stays 4.
            int signalsVisible = 4;

            int minHeight = 40;

            for(int itemIndex = 0; itemIndex <= (SignalConfigurationView.MAX_SIGNAL_COUNT / 5) - 1; itemIndex++) { //Resets enabled/disabled in menus.
                _graphMenu.MenuItems[3].MenuItems[itemIndex].Enabled = false;
                ui_graphViewPlotComponent.ContextMenu.MenuItems[3].MenuItems[itemIndex].Enabled = false;
                ui_targetVisibleSignalsMultiViewButton.DropDownItems[itemIndex].Enabled = false;
            }

            for(int visibleSignals = SignalConfigurationView.MAX_SIGNAL_COUNT; visibleSignals >= 5; visibleSignals -= 5) {
                if(ui_graphViewPlotComponent.Height / visibleSignals >= minHeight) {
                    for(int subMenuIndex = 0; subMenuIndex <= (visibleSignals / 5) - 1; subMenuIndex++) {
                        _graphMenu.MenuItems[3].MenuItems[subMenuIndex].Enabled = true;
                        ui_graphViewPlotComponent.ContextMenu.MenuItems[3].MenuItems[subMenuIndex].Enabled = true;
                        ui_targetVisibleSignalsMultiViewButton.DropDownItems[subMenuIndex].Enabled = true;
                    }

                    signalsVisible = visibleSignals - 1;
                    break;
                }
            }

            // The smaller of the stored target and the fitting limit is applied. The plot is
            // passed as sender, so the handler leaves _targetMultiViewScrollSize and the menu
            // ticks unchanged, and a larger target returns once the plot grows.
            if(_targetMultiViewScrollSize <= signalsVisible) {
                ui_setSignalAmountVisibleMultiView(sender, e, _targetMultiViewScrollSize);
            } else {
                ui_setSignalAmountVisibleMultiView(sender, e, signalsVisible);
            }

        }

        /// <summary>
        /// A Span change on any linear scale recomputes Y axis precision and, when signals exist,
        /// the X axis decimals.
        /// </summary>
        private void Ui_graphViewPlotComponent_PropertyChanged(object sender, Iocomp.Classes.PropertyChangedEventArgs e) {
            if(sender is ScaleRangeLinear && e.Name == "Span") {
                ChangeYAxisDecimalAmount();
                ChangeXAxisDecimalAmount();
            }
        }

        /// <summary>
        /// When the legend panel is wider than its columns, the splitter moves so the panel is the
        /// column sum plus _checkBoxSize; with widths 20+20+180+26+65+65+65 = 441 and an 802-pixel
        /// container the splitter lands at 345.
        /// </summary>
        private void ui_legendGridView_SizeChanged(object sender, EventArgs e) {
            if(_legendColumnWidths != null) {
                int columnSizeSum = _legendColumnWidths.Sum();

                if(ui_plotSplitContainer.Panel2.Width > columnSizeSum) {
                    ui_plotSplitContainer.SplitterDistance = ui_plotSplitContainer.Width - columnSizeSum - _checkBoxSize;
                }
            }
        }

        /// <summary>
        /// Refreshes the stored widths after a column resize and narrows the grid to their sum if
        /// it is wider, which can raise SizeChanged and move the splitter.
        /// </summary>
        private void ui_legendGridView_ColumnWidthChanged(object sender, DataGridViewColumnEventArgs e) {
            if(_legendColumnWidths != null) {
                UpdateLegendColumnSizeList();
                ui_legendGridView.Width = Math.Min(_legendColumnWidths.Sum(), ui_legendGridView.Width);
            }
        }

        /// <summary>
        /// Draws the selected signal's trace at double thickness on layer 101 and resets every
        /// other trace; with nothing selected all traces return to normal. In multi view with a
        /// scrollbar it scrolls so the selected signal is the first row, clamped to Maximum -
        /// MULTI_VIEW_SCROLL_SIZE; with Maximum 11 and size 4, index 9 gives Value 7.
        /// </summary>
        private void ui_legendGridView_SelectionChanged(object sender, EventArgs e) {
            if(ui_legendGridView.SelectedRows.Count == 0) {
                foreach(PlotChannelTrace channel in ui_graphViewPlotComponent.Channels) {
                    channel.Trace.Thickness = GraphComponentPropertySetter.TRACELINE_THICKNESS;
                    channel.Layer = 100;
                }
            }

            foreach(DataGridViewRow row in ui_legendGridView.SelectedRows) {
                if(row.Tag == null) {
                    return; //Occurs before everything is initialized.
                }

                foreach(PlotChannelTrace channel in ui_graphViewPlotComponent.Channels) { // If selected item has enabled data channel, the data channel is thickened
                    if(string.Format("{0}", row.Tag).Equals(channel.Name)) {
                        channel.Trace.Thickness = GraphComponentPropertySetter.TRACELINE_THICKNESS * 2;
                        channel.Layer = 101;
                    } else {
                        channel.Trace.Thickness = GraphComponentPropertySetter.TRACELINE_THICKNESS;
                        channel.Layer = 100;
                    }
                }

                if(ui_MultiViewScrollBar.Visible) {
                    // The lookup key is the first space-separated word of the Name cell followed
                    // by the Tag; "Speed [km/h]" contributes only "Speed".
                    string key = row.Cells[ui_legendColumnSignalName.Name].Value.ToString().Split(' ')[0] + row.Tag?.ToString();

                    if(_graphComponent.GetSortedVisibleInMultiView() != null && _graphComponent.GetSortedVisibleInMultiView().ContainsKey(key)) {
                        int keyIndex = _graphComponent.GetSortedVisibleInMultiView().IndexOfKey(key);

                        if(keyIndex <= ui_MultiViewScrollBar.Maximum - GraphComponentPropertySetter.MULTI_VIEW_SCROLL_SIZE) {
                            ui_MultiViewScrollBar.Value = keyIndex;
                        } else {
                            ui_MultiViewScrollBar.Value = ui_MultiViewScrollBar.Maximum - GraphComponentPropertySetter.MULTI_VIEW_SCROLL_SIZE;
                        }
                    }
                }
            }
        }

        private void ui_panelCollapsedExpandedButton_Click(object sender, EventArgs e) {
            TogglePanelCollapsedState();
            ui_legendGridView.Refresh();
        }

        private void ui_plotSplitContainer_SplitterMoved(object sender, SplitterEventArgs e) {
            ui_legendGridView.Refresh();
            // The recorded width is what GetControlConfigurationToSave writes as the legend width.
            _panel2Width = ui_plotSplitContainer.Panel2.Width;
            UpdateButtonMargin();
        }

        /// <summary>
        /// A disabled button, as with no signals, forces the collapsed state; otherwise the legend
        /// keeps its collapsed flag and only icon and tooltip follow it. The tooltip reads
        /// "Collapse" only when the button is enabled and the legend is open.
        /// </summary>
        private void ui_panelCollapsedExpandedButton_EnabledChanged(object sender, EventArgs e) {
            var isCollapsed = ui_plotSplitContainer.Panel2Collapsed || !ui_panelCollapsedExpandedButton.Enabled;
            string tooltip = isCollapsed ? string.Empty : "Collapse";
            Image image = isCollapsed ? _expandedImg : _collapsedImg;

            SetPanelState(isCollapsed, tooltip, image);
            UpdateButtonMargin();
        }

        /// <summary>
        /// Builds a new list of new DBCSignal objects from the configured signals for the dialog to
        /// edit; the edited list comes back through UpdateSignalList.
        /// </summary>
        private List<DBCSignal> GetSignalList() {
            List<DBCSignal> configuredSignalsCopyList = new List<DBCSignal>();

            foreach(DBCSignal configuredSignal in _configuredSignalList) {
                configuredSignalsCopyList.Add(new DBCSignal(configuredSignal));
            }

            return configuredSignalsCopyList;
        }

        /// <summary>
        /// Called back by the dialog with the edited list. Inside the lock that SendCANFrame holds,
        /// the lookup cache is cleared and a new list replaces the old, so frame handling rebuilds
        /// lookups for the new signals. An empty list collapses the legend; a non-empty list
        /// arriving while the collapse button is still disabled opens it.
        /// </summary>
        private void UpdateSignalList(List<DBCSignal> modifiedSignalList) {
            lock(this) {
                _databaseSignalCache.Clear(); // Clears cache so that the signals can be updated.
                _configuredSignalList = new List<DBCSignal>(modifiedSignalList);
            }

            if(_configuredSignalList.Count <= 0) {
                ui_plotSplitContainer.SplitterDistance = ui_plotSplitContainer.Width - _defaultPanel2Width;
                ui_plotSplitContainer.Panel2Collapsed = true;
                ui_multiViewButton.Enabled = false;
            } else if(ui_panelCollapsedExpandedButton.Enabled == false) {
                ui_plotSplitContainer.Panel2Collapsed = false;
                ui_multiViewButton.Enabled = true;
            }

            UpdateGraphComponents();
            UpdateUi();

            PopulateLegendListView();

            if(ui_legendGridView.Rows.Count > 0) {
                // Reselects the row the dialog reports, by index into the name-sorted rows.
                ui_legendGridView.Rows[_signalConfigurationView.SelectedItemInLegend].Selected = true;
            }
        }

        /// <summary>
        /// Sets the X axis from the range chosen in the export form; 12 and 30 give Min 12 and Span
        /// 18.
        /// </summary>
        private void ExportGraphDataUpdateXaxis(int lowerValue, int higherValue) {
            PlotXAxis xaxis = _graphComponent.GetXAxis();

            xaxis.Min = lowerValue;
            xaxis.Span = higherValue - lowerValue;
        }

        /// <summary>
        /// Runs on the UI thread through the BackgroundWorker. A value at or above ProgressBarMax
        /// closes the dialog, which ends its ShowDialog call in ui_exportGraphDataButton_Click;
        /// smaller values move the bar.
        /// </summary>
        private void _generateLogBackgroundWorker_ProgressChanged(object sender, ProgressChangedEventArgs e) {
            if(e.ProgressPercentage >= _progressDialogue.ProgressBarMax) {
                _progressDialogue.Close();
            } else {
                _progressDialogue.ProgressBarValue = e.ProgressPercentage;
            }
        }

        #endregion

        #region Event handeler for ICANDataGUIInterface

        private string[] GetAvailableChannels() {
            return _availableChannels;
        }

        /// <summary>
        /// Sets the available channels to the signal configuration view.
        /// </summary>
        /// <param name="availableChannels">An array with all available channel counted from CAN Manager settings</param>
        public void SetAvailableChannels(string[] availableChannels) {
            _availableChannels = availableChannels;
        }

        /// <summary>
        /// The same object the host can show or hide through SetMenuItemVisible.
        /// </summary>
        public MenuItem GetContextMenu() {
            return _graphMenu;
        }

        /// <summary>
        /// Forwards the dialog's copy request to the host, with this control as sender and the
        /// dialog's target list.
        /// </summary>
        private void CopySignalsFromThisViewEvent(List<DBCSignal> targetList) {

            //Copy signals to new control
            NewCopySignalsEvent(this, targetList);
        }

        #endregion

        /// <summary>
        /// Select signal from list that matches y-axis click.
        /// </summary>
        private void Yaxis_Click(object sender, MouseEventArgs e) {
            // Signal Y axes are named with the signal's unique key, compared here with row Tags;
            // selecting the row raises SelectionChanged, which highlights the trace.
            if(!(sender is PlotYAxis yAxis)) {
                return;
            }

            foreach(DataGridViewRow row in ui_legendGridView.Rows) {
                if(yAxis.Name == string.Format("{0}", row.Tag)) {
                    ui_legendGridView.ClearSelection();
                    row.Selected = true;
                    break;
                }
            }
        }

        private void ChangeXAxisDecimalAmount() {
            if(_configuredSignalList.Count > 0) {
                _graphComponent.UpdateDecimalAmountOnAxis();
            }
        }

        /// <summary>
        /// Select signal from list that matches datacursor click.
        /// </summary>

        private void Datacursor_Click(object sender, MouseEventArgs e) {
            // Cursor names are the row Tag, a dot and the view state, e.g. "key.Multi". A right
            // click also opens the legend menu over the plot, so its Popup sees the plot as
            // SourceControl and shows the shortened menu.
            if(!(sender is PlotDataCursorChannel datacursors)) {
                return;
            }

            foreach(DataGridViewRow row in ui_legendGridView.Rows) {
                if(datacursors.Name == string.Format("{0}.{1}", row.Tag, _currentViewState)) {
                    ui_legendGridView.ClearSelection();
                    row.Selected = true;
                    break; //No need to continue iterration after match has been found.
                }
            }

            if(e.Button == MouseButtons.Right) {
                ui_legendContextMenuStrip.Show(ui_graphViewPlotComponent, e.Location); //Show legendview contextmenu when triggered from graph.
            }
        }

        /// <summary>
        /// Defines what page are to be printed in the PrintPreview window. In our implementation, we only have one page the graph.
        /// </summary>
        private void PrintDocument_PrintPage(object sender, PrintPageEventArgs e) {
            // Fits the snapshot inside the page margins without distortion: an 800 by 400 image on
            // 1000 by 700 margins is wider in ratio (2 against about 1.43), so width stays 1000
            // and height becomes 500.
            Rectangle pageMargins = e.MarginBounds;

            if((double)_graphMemoryImage.Width / _graphMemoryImage.Height > (double)pageMargins.Width / pageMargins.Height) {// fit to page width
                pageMargins.Height = (int)((double)_graphMemoryImage.Height / _graphMemoryImage.Width * pageMargins.Width);
            } else {                                                                // fit to page height
                pageMargins.Width = (int)((double)_graphMemoryImage.Width / _graphMemoryImage.Height * pageMargins.Height);
            }

            e.Graphics.DrawImage(_graphMemoryImage, pageMargins);
        }

        /// <summary>
        /// Resets tracked timestamps
        /// </summary>
        private void ResetTimeStamp() {
            _previousTimeStamp.Clear();
        }

        #region Click event handlers for common controls

        /// <summary>
        /// Pushes current Y axis limits into the signals before the dialog reads them, then passes
        /// the selected row index so the dialog can start at that signal; the dialog is modal and
        /// returns edits through UpdateSignalList.
        /// </summary>
        private void OpenSignalConfigurationView() {
            SynchronizeYAxes();

            if(ui_legendGridView.SelectedRows.Count > 0) {
                _signalConfigurationView.SelectedItemInLegend = ui_legendGridView.SelectedRows[0].Index;
            }

            _signalConfigurationView.ShowDialog();
        }

        private void OpenSignalConfigurationView(object sender, EventArgs e) {
            OpenSignalConfigurationView();
        }

        /// <summary>
        /// Does nothing when the state is unchanged. Otherwise sets the plot's mouse mode (cursors
        /// in Single, pan and zoom in Multi), flips menu items 1 to 3 in both menus and the toolbar
        /// drop-down, then saves Y axis limits into the signals and rebuilds components so each
        /// takes its settings for the new view.
        /// </summary>
        private void SetViewSate(ViewState state) { // Sets perspective/state of camera for graph
            if(_currentViewState != state) {
                _currentViewState = state;
                if(state == ViewState.Multi) {
                    _currentViewState = ViewState.Multi;
                    ui_graphViewPlotComponent.ToolBarAdapter.DataViewMouseMode = Iocomp.Types.PlotDataViewMouseMode.PanAndZoom;
                    ui_plotContextMenuStrip.MenuItems[1].Enabled = true;
                    _graphMenu.MenuItems[1].Enabled = true;
                    ui_plotContextMenuStrip.MenuItems[2].Enabled = false;
                    _graphMenu.MenuItems[2].Enabled = false;
                    ui_plotContextMenuStrip.MenuItems[3].Visible = true;
                    _graphMenu.MenuItems[3].Visible = true;
                    ui_targetVisibleSignalsMultiViewButton.Enabled = true;
                } else {
                    _currentViewState = ViewState.Single;
                    ui_graphViewPlotComponent.ToolBarAdapter.DataViewMouseMode = Iocomp.Types.PlotDataViewMouseMode.DataCursors;
                    ui_plotContextMenuStrip.MenuItems[1].Enabled = false;
                    _graphMenu.MenuItems[1].Enabled = false;
                    ui_plotContextMenuStrip.MenuItems[2].Enabled = true;
                    _graphMenu.MenuItems[2].Enabled = true;
                    ui_plotContextMenuStrip.MenuItems[3].Visible = false;
                    _graphMenu.MenuItems[3].Visible = false;
                    ui_targetVisibleSignalsMultiViewButton.Enabled = false;
                }

                SynchronizeYAxes();
                UpdateGraphComponents();
            }
        }

        private void ui_settingsButton_Click(object sender, EventArgs e) {
            OpenSignalConfigurationView();
        }

        private void ui_singleViewButton_Click(object sender, EventArgs e) {
            // The selected row index is read before the view switch and reapplied after the legend
            // is rebuilt; rows are sorted by name both times, so the index points at the same
            // signal.
            bool rowSelected = ui_legendGridView.SelectedRows.Count > 0;

            int selectedRow = 0;
            if(rowSelected) {
                selectedRow = ui_legendGridView.SelectedRows[0].Index;
            }

            SetViewSate(ViewState.Single);
            PopulateLegendListView();

            if(rowSelected) {
                ui_legendGridView.Rows[selectedRow].Selected = true;
            }
        }

        private void ui_multiViewButton_Click(object sender, EventArgs e) {
            bool rowSelected = ui_legendGridView.SelectedRows.Count > 0;

            int selectedRow = 0;
            if(rowSelected) {
                selectedRow = ui_legendGridView.SelectedRows[0].Index;
            }

            SetViewSate(ViewState.Multi);
            PopulateLegendListView();

            if(rowSelected) {
                ui_legendGridView.Rows[selectedRow].Selected = true;
            }
        }

        /// <summary>
        /// The two tracking buttons are kept opposite to each other; Timer_Tick also resets them
        /// from GetTracking on each tick while the bus is on.
        /// </summary>
        private void ui_trackingResumeButton_Click(object sender, EventArgs e) {
            ui_trackingResumeButton.Enabled = false;
            ui_trackingPauseButton.Enabled = true;

            // Make all graphs continue tracking
            _graphComponent.ResumeTracking();
        }

        private void ui_trackingPauseButton_Click(object sender, EventArgs e) {
            ui_trackingResumeButton.Enabled = true;
            ui_trackingPauseButton.Enabled = false;

            // Pause all graphs.
            _graphComponent.PauseTracking();
        }

        /// <summary>
        /// Clears plotted points and the frame buffer but keeps the signal list and legend rows.
        /// </summary>
        private void ui_clearDataButton_Click(object sender, EventArgs e) {
            _graphComponent.ClearData();
            ClearBuffer();
        }

        /// <summary>
        /// Sets the page size, a static member shared by every PlotControl, and the matching
        /// LargeChange. Only a MenuItem or ToolStripMenuItem sender records the amount as the new
        /// target and ticks the menus; resize calls pass the plot and leave them. A Value at or
        /// beyond the last valid start returns to 0: Maximum 11 with new size 9 gives a limit of 2,
        /// so Value 5 becomes 0.
        /// </summary>
        private void ui_setSignalAmountVisibleMultiView(object sender, EventArgs e, int amount) {
            GraphComponentPropertySetter.MULTI_VIEW_SCROLL_SIZE = amount;
            ui_MultiViewScrollBar.LargeChange = GraphComponentPropertySetter.MULTI_VIEW_SCROLL_SIZE + 1;
            int maxScrollIndex = ui_MultiViewScrollBar.Maximum - GraphComponentPropertySetter.MULTI_VIEW_SCROLL_SIZE;

            if(sender.GetType().Name == "MenuItem" || sender.GetType().Name == "ToolStripMenuItem") {
                CheckSignalAmountVisibleInMenus(amount);
                _targetMultiViewScrollSize = amount;
            }

            if(ui_MultiViewScrollBar.Value >= maxScrollIndex) {
                ui_MultiViewScrollBar.Value = 0;
            }

            UpdateUi();
        }

        /// <summary>
        /// Snapshots the ring buffer, its pointer and full flag before showing any dialog, clamps
        /// the X axis, then lets the export form pick range and mode. CSV data is collected from
        /// the plot right after the form closes; ASCII and BLF are written from the snapshot on the
        /// worker while a modal progress dialog runs.
        /// </summary>
        private void ui_exportGraphDataButton_Click(object sender, EventArgs e) {
            SaveFileDialog saveFileDialog = new SaveFileDialog();
            // The default file name is the last path segment of the parent form's title with the
            // ".cantrace" text removed, so "logs/run.cantrace" gives "run".
            string fileName = this.ParentForm.Text.Split('/', '\\').Last().Replace(".cantrace", "");

            // Make non mutable copies of General control parmeters, because they COULD be changed in the simulation thread
            CanMessageData[] tempBuffer = new CanMessageData[_bufferMaxSize];
            int tempBufferPointer = _bufferPointer;
            bool isTempBufferFull = _isBufferFull;
            _canMessageBuffer.CopyTo(tempBuffer, 0);

            PlotXAxis xaxis = _graphComponent.GetXAxis();

            SetValuesToExportGraphData(xaxis, tempBuffer, tempBufferPointer, isTempBufferFull);

            DialogResult dialogResult = _exportGraphDataView.ShowDialog();

            saveFileDialog.FileName = fileName + "_ExportedLog";

            if(dialogResult == DialogResult.OK) {
                Plot dummyChart = FormatChannelDataToCSV(xaxis.Min, xaxis.Min + xaxis.Span);

                // Export mode values from the form's settings: 1 ASCII, 2 CSV, 3 BLF; the same
                // value is passed on as the log type.
                const int ASCII = 1, CSV = 2, BLF = 3;

                switch(_exportGraphDataView.LogSettings.ExportMode) {
                case ASCII:
                    saveFileDialog.Filter = "ASCII file (*.asc)|*.asc|Text file (*.txt)|*.txt";
                    saveFileDialog.DefaultExt = "asc";
                    break;
                case BLF:
                    saveFileDialog.Filter = "BLF file (*.blf)|*.blf";
                    saveFileDialog.DefaultExt = "blf";
                    break;
                case CSV:
                    saveFileDialog.FileName = fileName + "_GraphData";
                    saveFileDialog.Filter = "CSV file (*.csv)|*.csv";
                    saveFileDialog.DefaultExt = "csv";
                    break;
                }

                DialogResult result = saveFileDialog.ShowDialog();

                string path = saveFileDialog.FileName;

                if(result == DialogResult.OK) {
                    switch(_exportGraphDataView.LogSettings.ExportMode) {
                    case ASCII:
                    case BLF:
                        string logFormat = _exportGraphDataView.LogSettings.ExportMode == ASCII ? "ASCII" : "BLF";
                        _progressDialogue = new ProgressDialogue();

                        _progressDialogue.Text = "Generating " + logFormat + " log file";
                        _progressDialogue.Description = "Log file is generating...";
                        // The progress maximum is the last buffer index when the buffer has
                        // wrapped, otherwise the number of frames stored; the worker reports
                        // buffer indexes against it.
                        _progressDialogue.ProgressBarMax = isTempBufferFull ? _bufferMaxSize - 1 : tempBufferPointer;

                        // The lambda reads xaxis and the export form's mode when it runs on the
                        // worker thread; the snapshot buffer, pointer, full flag and path are
                        // locals it captures.
                        _generateLogBackgroundWorker.RunWorkerAsync(new Action(() => ExportChannelDataToLog(xaxis.Min, xaxis.Min + xaxis.Span, path, tempBuffer, tempBufferPointer, isTempBufferFull, _exportGraphDataView.LogSettings.ExportMode)));

                        // ShowDialog blocks until the worker's final progress report closes it or
                        // the user cancels; cancelling sets CancellationPending, which the write
                        // loops check on each frame.
                        if(_progressDialogue.ShowDialog() == DialogResult.Cancel) {
                            _generateLogBackgroundWorker.CancelAsync();
                        }
                        break;
                    case CSV:
                        try {
                            dummyChart.SaveDataToFile(path);
                        } catch(Exception ex) {
                            MessageBox.Show("Error: " + ex.Message, "Error occured while saving", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                        break;
                    }
                }

                // The detached plot is disposed whenever the export form returned OK, including
                // when the save dialog was cancelled.
                dummyChart.Dispose();
            }
        }

        /// <summary>
        /// Paints a column of texts with images - ex cursor, show/hide.
        /// </summary>
        private bool HeaderPaint(Image img, DataGridViewCellPaintingEventArgs e) {
            // Centers the image in the cell: a 20-pixel-wide cell with a 20 by 20 icon puts x at
            // the cell's left edge, and a 24-pixel-high header puts y 2 below its top. Background
            // and content are painted first so the icon sits on the normal header look.
            Rectangle cell = e.CellBounds;

            // Calculate the top/left coordinates where the image should be painted.
            // The image is located in the center of the column's header
            int x = cell.Left + (cell.Width - img.Width) / 2;
            int y = cell.Top + (cell.Height - img.Height) / 2;

            // Fill the cell's background first; this will also fill the background color
            // behind the image and will respect any cell-based BackColor styling
            e.PaintBackground(cell, true);

            // Paint any additional borders/content for the column header
            e.PaintContent(cell);

            // Draw the header icon from the embedded resources.

            e.Graphics.DrawImage(img, new Rectangle(x, y, img.Width, img.Height));

            e.Handled = true;

            return true;
        }

        /// <summary>
        /// Paints a column of disabled checkboxes in the legend view and prevents mouse interaction.
        /// </summary>
        private bool PaintDisabledCheckBox(int columnIndex, int rowIndex, DataGridViewCellPaintingEventArgs e) {
            // Only read-only cursor cells are drawn here; editable ones return false and get
            // default painting. The box is a 16-pixel square centred in the cell, drawn over the
            // erased background, and the border is repainted last.
            var disableCell = ui_legendGridView[columnIndex, rowIndex];

            if(!disableCell.ReadOnly) {
                return false;
            }

            Rectangle cell = e.CellBounds;

            cell.X += (cell.Width - _checkBoxSize) / 2;
            cell.Y += (cell.Height - _checkBoxSize) / 2;

            cell.Width = _checkBoxSize;
            cell.Height = _checkBoxSize;

            e.CellStyle.BackColor = _disabledCheckBoxBackColor;

            // Erase the cell by printing the background for the cell with the provided DataGridViewPaintParts object.
            e.Paint(e.CellBounds, DataGridViewPaintParts.Background);

            // Draw disabled checkbox using visual styles, falling back to ControlPaint when they are not supported
            if(VisualStyleRenderer.IsSupported) {
                if(disableCell is DataGridViewCheckBoxCell) {
                    var renderState = VisualStyleElement.Button.CheckBox.UncheckedDisabled;
                    VisualStyleRenderer vsr = new VisualStyleRenderer(renderState);
                    vsr.DrawBackground(e.Graphics, cell);
                }
            } else {
                ControlPaint.DrawCheckBox(e.Graphics, cell, ButtonState.Inactive);
            }

            e.Paint(e.CellBounds, DataGridViewPaintParts.Border);

            return true;
        }

        /// <summary>
        /// Paints a column of texts with images, ex cursor, show/hide and disables all checkboxes when signallist is empty.
        /// </summary>
        private void ui_legendGridView_CellPainting(object sender, DataGridViewCellPaintingEventArgs e) {
            // RowIndex -1 is the header row, where the show/hide and cursor columns get icons
            // instead of text. In body rows only the cursor column is custom-drawn, with e.Handled
            // taken from PaintDisabledCheckBox.
            if(e.RowIndex == -1) {
                switch(e.ColumnIndex) { //Paint entire header column with image.
                case _showHideColumnIndex:
                    e.Handled = HeaderPaint(_showHideSignalImg, e);
                    break;
                case _dataCursorColumnIndex:
                    e.Handled = HeaderPaint(_dataCursorsImg, e);
                    break;
                }
            } else if(e.ColumnIndex == _dataCursorColumnIndex) {
                e.Handled = PaintDisabledCheckBox(e.ColumnIndex, e.RowIndex, e);
            }
        }

        /// <summary>
        /// Indicates whether a rowIndex is in the legendview.
        /// </summary>
        private bool IsValidRow(int rowIndex) {
            return rowIndex >= 0;
        }

        /// <summary>
        /// Event that triggers when manually changing a checkbox in legend.
        /// </summary>
        private void legendGridView_CellClick(object sender, DataGridViewCellEventArgs e) {

            if(!IsValidRow(e.RowIndex)) { //If rowIndex is invalid, value becomes -1, and crashes program, therefore return.
                return;
            }
            // Wired to CellContentClick, so this runs when the check box itself is hit; the cursor
            // column acts on the selected rows rather than on e.RowIndex.
            switch(e.ColumnIndex) {
            case _showHideColumnIndex:
                ToggleCheckbox(e.RowIndex);
                break;
            case _dataCursorColumnIndex:
                HandleDataCursorToggle();
                break;
            }
        }

        /// <summary>
        /// Event that triggers when double clicking an item in legend.
        /// </summary>
        private void legendGridView_CellDoubleClick(object sender, DataGridViewCellEventArgs e) {

            if(!IsValidRow(e.RowIndex)) { //If rowIndex is invalid, value becomes -1, and crashes program, therefore return.
                return;
            }
            // Double-clicking any cell except the cursor column toggles the signal's visibility;
            // the cursor column toggles the cursors of the selected rows.
            if(e.ColumnIndex != _dataCursorColumnIndex) {
                ToggleCheckbox(e.RowIndex);
            } else {
                HandleDataCursorToggle();
            }
        }

        /// <summary>
        /// Event that makes it possible to deselect all items in legend, brings up contextmenu upon right mouse click.
        /// </summary>
        private void ui_legendGridView_CellMouseDown(object sender, DataGridViewCellMouseEventArgs e) {
            // A right click first selects the row under the mouse so the context menu's Popup
            // finds a selection; a right click on a header row leaves nothing selected, which
            // gives the no-selection menu.
            if(e.Button == MouseButtons.Right) {
                ui_legendGridView.ClearSelection();

                if(IsValidRow(e.RowIndex)) {
                    ui_legendGridView.Rows[e.RowIndex].Selected = true;
                }
            }
        }

        /// <summary>
        /// Deselects a legend item if clicking elsewhere
        /// </summary>
        private void ui_legendGridView_MouseDown(object sender, MouseEventArgs e) {
            // Also drops sub-focus on the plot, so no plot element stays focused after the legend
            // is clicked.
            ui_legendGridView.ClearSelection();
            ui_graphViewPlotComponent.ClearSubFocus();
        }


        /// <summary>
        /// Disabling also unchecks the cell, so a hidden signal's cursor box reads unchecked.
        /// </summary>
        private void SetDataCursorCellEnabled(int row, bool enabled) {
            var dataCursorCell = ui_legendGridView.Rows[row].Cells[_dataCursorColumnName];

            if(enabled) {
                dataCursorCell.ReadOnly = false;
            } else {
                dataCursorCell.Value = false;
                dataCursorCell.ReadOnly = true;

            }
        }

        /// <summary>
        /// Toggles column 0 for the row, applies the visibility to the signal and graph, locks or
        /// unlocks the cursor cell to match, commits the edit and repaints the cursor cell so its
        /// disabled look updates.
        /// </summary>
        private void ToggleCheckbox(int rowIndex) {
            var checkboxCell = ui_legendGridView.Rows[rowIndex].Cells[0] as DataGridViewCheckBoxCell;

            var toggleState = !Convert.ToBoolean(checkboxCell?.Value);
            checkboxCell.Value = toggleState;

            LegendCheckboxValueChanged(ui_legendGridView.Rows[rowIndex], toggleState);
            SetDataCursorCellEnabled(rowIndex, toggleState);
            ui_legendGridView.EndEdit();

            InvalidateDataCursorCell(rowIndex);
        }

        /// <summary>
        /// For each selected row asks the graph component to flip that row's cursor for the current
        /// view, writes the returned cursor's Visible into the cell and repaints it.
        /// </summary>
        private void HandleDataCursorToggle() {
            if(ui_legendGridView.SelectedRows.Count == 0) { // No row is selected or no row is able to be selected.
                return;
            }

            foreach(DataGridViewRow row in ui_legendGridView.SelectedRows) {
                int rowIndex = row.Index;

                PlotDataCursorChannel selectedDataCursor = _graphComponent.ShowHideDatacursor(row, _currentViewState);
                ui_legendGridView[_dataCursorColumnIndex, rowIndex].Value = selectedDataCursor.Visible;

                ui_legendGridView.EndEdit();
                InvalidateDataCursorCell(rowIndex);
            }
        }

        private void InvalidateDataCursorCell(int rowIndex) {
            ui_legendGridView.InvalidateCell(ui_legendGridView[_dataCursorColumnName, rowIndex]);
        }

        private void ui_ConfigureSignals_Click(object sender, EventArgs e) {
            OpenSignalConfigurationView();
        }

        private void ui_toolStrip_Click(object sender, EventArgs e) {
            // Clicking the tool strip takes focus away from plot elements.
            ui_graphViewPlotComponent.ClearSubFocus();
            ui_toolStrip.Focus();
        }

        private void ui_printGraphButton_Click(object sender, EventArgs e) {
            // Takes a new snapshot first, since PrintPage draws _graphMemoryImage; the preview is
            // landscape and sized to the page bounds of the default settings.
            CopyGraphToBitmap();

            PrintDocument.DefaultPageSettings.Landscape = true;

            PrintPreviewDialog.ClientSize = PrintDocument.DefaultPageSettings.Bounds.Size;
            PrintPreviewDialog.StartPosition = FormStartPosition.CenterParent;
            PrintPreviewDialog.ShowDialog();
        }

        private void ui_saveGraphAsPNG_Click(object sender, EventArgs e) {
            // The PNG is the same split-container snapshot used for printing, so it includes the
            // legend when expanded.
            CopyGraphToBitmap();

            string logfileName = this.ParentForm.Text.Split('/', '\\').Last().Replace(".cantrace", "");
            string graphImageName = logfileName + "_graph";

            SaveFileDialog ImageDialog = new SaveFileDialog {
                DefaultExt = "png",
                AddExtension = true,
                Filter = "Images (*.png)|*.png",
                FileName = graphImageName
            };

            if(ImageDialog.ShowDialog() == DialogResult.OK) {
                _graphMemoryImage.Save(ImageDialog.FileName, ImageFormat.Png);
            }
        }

        private void ui_copyGraphAsImage_Click(object sender, EventArgs e) {
            CopyGraphToBitmap();

            // The success message appears only if the clipboard reports an image after SetImage.
            System.Windows.Forms.Clipboard.SetImage(_graphMemoryImage);

            if(Clipboard.ContainsImage()) {
                MessageBox.Show("Graph copied as image", "Copy successful", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// When "print"-button is pressed in PrintPreview mode, PrintDocument is triggered.
        /// </summary>
        private void ui_printPreviewPrintMenuItem_Click(object sender, EventArgs e) {
            // Prints from the preview's Print button and closes the preview on success; exceptions
            // are shown in a message box instead of propagating.
            try {
                PrintDocument.Print();
                PrintPreviewDialog.Close();
            } catch(Exception ex) {
                MessageBox.Show("Error: " + ex.Message, "Error occured while printing", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// When the "printer settings"-button is pressed in PrintPreview mode, printer settings is showed.
        /// </summary>
        private void ui_printPreviewPrinterSettingsMenuItem_Click(object sender, EventArgs e) {
            // Applies the chosen printer to PrintDocument and assigns the document to the preview
            // again.
            if(PrinterSettingsDialog.ShowDialog() == DialogResult.OK) {
                PrintDocument.PrinterSettings = PrinterSettingsDialog.PrinterSettings;
                PrintPreviewDialog.Document = PrintDocument;
            }
        }

        private void ui_showHideDatacursor_Click(object sender, EventArgs e) {
            HandleDataCursorToggle();
        }

        /// <summary>
        /// Changes the style of the datacursors for selected row
        /// </summary>
        private void ui_menuItemCursorStyleSubitem_Click(object sender, EventArgs e) {
            // Casts the menu item's Index to PlotDataCursorMultipleStyle, so submenu order
            // (Values-XY at 0 to Inverse-delta-Y at 6) has to follow that enum's order; the style
            // goes to the current view's cursor of each selected row.
            var menu = sender as MenuItem;

            foreach(DataGridViewRow row in ui_legendGridView.SelectedRows) {
                foreach(PlotDataCursorChannel datacursor in ui_graphViewPlotComponent.DataCursors) {
                    if(string.Format("{0}.{1}", row.Tag, _currentViewState) == datacursor.Name) {
                        datacursor.Style = (Iocomp.Types.PlotDataCursorMultipleStyle)menu.Index;
                    }
                }
            }
        }

        private void ui_showHideAllDatacursors_Click(object sender, EventArgs e) {
            // Acts on the graph first, then mirrors cursor visibility into the legend's cursor
            // column.
            _graphComponent.ShowHideAllDatacursors(_currentViewState);
            UpdateLegendDataCursorValue();
        }

        private void ui_resetAllDatacursors_Click(object sender, EventArgs e) {
            _graphComponent.ResetAllDatacursors(_currentViewState);

            UpdateLegendDataCursorValue();
        }

        /// <summary>
        /// Event handler to enable and update contextmenu depending on the state of the selected datacursor
        /// </summary>
        private void ui_legendContextMenuStrip_Popup(object sender, EventArgs e) {
            // Rebuilds the legend menu each time it opens; items are 0 show/hide cursor, 1 cursor
            // style, 2 separator, 3 configure signals, 4 show/hide all, 5 reset all. With a row
            // selected, the style entry matching the cursor's Style is ticked and item 0 is
            // enabled only when the cursor's channel is visible; opened over the plot, the menu
            // shrinks to items 0 and 1 with item 0 reading "Hide". Without a selection items 3 to
            // 5 show. Multi view hides the style submenu.
            var menu = sender as ContextMenu;

            foreach(MenuItem item in menu.MenuItems[1].MenuItems) { //Uncheck all checked datacursorstyle menuitems
                item.Checked = false;
            }

            if(ui_legendGridView.SelectedRows.Count != 0) { //Item selected
                menu.MenuItems[0].Visible = true;
                menu.MenuItems[1].Visible = true;

                if(menu.SourceControl == ui_graphViewPlotComponent) { // Request originates from graph
                    menu.MenuItems[0].Text = "Hide";
                    menu.MenuItems[2].Visible = false;
                    menu.MenuItems[3].Visible = false;
                    menu.MenuItems[4].Visible = false;
                    menu.MenuItems[5].Visible = false;
                } else { // Request originates from legendview
                    menu.MenuItems[0].Text = "Show/Hide cursor";
                    menu.MenuItems[2].Visible = true;
                    menu.MenuItems[3].Visible = true;
                    menu.MenuItems[4].Visible = true;
                    menu.MenuItems[5].Visible = true;
                }

                foreach(DataGridViewRow selectedRow in ui_legendGridView.SelectedRows) { //Update contextmenu accordingly
                    foreach(PlotDataCursorChannel datacursor in ui_graphViewPlotComponent.DataCursors) {
                        if(datacursor.Name == string.Format("{0}.{1}", selectedRow.Tag, _currentViewState)) {
                            int styleNumber = (int)datacursor.Style;
                            // The style value indexes the submenu directly, relying on the same
                            // order as ui_menuItemCursorStyleSubitem_Click.
                            menu.MenuItems[1].MenuItems[styleNumber].Checked = true;
                            menu.MenuItems[0].Enabled = datacursor.Channel.Visible;

                        }
                    }
                }
            } else {
                menu.MenuItems[0].Visible = false;
                menu.MenuItems[1].Visible = false;
                menu.MenuItems[2].Visible = false;
                menu.MenuItems[3].Visible = true;
                menu.MenuItems[4].Visible = true;
                menu.MenuItems[5].Visible = true;
            }

            if(_currentViewState == ViewState.Multi) { //Will not display menuItem if in multiview.
                menu.MenuItems[1].Visible = false;
            }
        }

        #endregion

        #region ConfigurationHandler methods

        /// <summary>
        /// Saves the state of all graph componenets
        /// </summary>
        /// <param name="XMLConfigurations">Reference to the object holding the configuration.</param>
        public void GetControlConfigurationToSave(ref cantrace_config XMLConfigurations) {
            // Writes view state, legend layout, multi-view target and, for each signal, one signal
            // record and two cursor records found by name "key.Single" and "key.Multi". Y axis
            // limits are synced first so ranges changed on the plot are saved.
            SynchronizeYAxes();

            XMLConfigurations._graphTabConfig.VIEWSTATE = (int)_currentViewState;
            XMLConfigurations._graphTabConfig.COLLAPSEDSTATE = ui_plotSplitContainer.Panel2Collapsed;
            XMLConfigurations._graphTabConfig.LEGENDWIDTH = _panel2Width;

            XMLConfigurations._graphTabConfig.LEGENDNAMECOLUMNWIDTH = ui_legendGridView.Columns[ui_legendColumnSignalName.Name].Width;

            XMLConfigurations._graphTabConfig.TARGET_MULTIVIEW_SCROLLSIZE = _targetMultiViewScrollSize;

            foreach(DBCSignal signal in _configuredSignalList) {
                ConfiguredSignalXml xmlSignal = new ConfiguredSignalXml();
                ConfiguredDatacursorXml xmlSingleDatacursor = new ConfiguredDatacursorXml();
                ConfiguredDatacursorXml xmlMultiDatacursor = new ConfiguredDatacursorXml();

                var singleDatacursor = (PlotDataCursorChannel)ui_graphViewPlotComponent.DataCursors[string.Format("{0}.{1}", signal.SignalUniqueIdentifier, ViewState.Single)];
                var multiDatacursor = (PlotDataCursorChannel)ui_graphViewPlotComponent.DataCursors[string.Format("{0}.{1}", signal.SignalUniqueIdentifier, ViewState.Multi)];

                //Storing signals
                xmlSignal.SignalName = signal.SignalName;
                xmlSignal.SignalFullName = signal.SignalFullName;
                xmlSignal.SignalShortName = signal.SignalShortName;
                xmlSignal.MessageName = signal.MessageName;
                xmlSignal.DatabaseName = signal.DatabaseName;
                xmlSignal.DatabaseAssignedChannel = signal.SoftwareChannel; // Hardware channel is not stored to be able to load configuration on different hardware interfaces.
                xmlSignal.MessageCanIdentifier = signal.MessageCanIdentifier;
                xmlSignal.SignalColorA = signal.SignalColor.A;
                xmlSignal.SignalColorB = signal.SignalColor.B;
                xmlSignal.SignalColorG = signal.SignalColor.G;
                xmlSignal.SignalColorR = signal.SignalColor.R;
                xmlSignal.VisibleInSingleGraphView = signal.VisibleInSingleGraphView;
                xmlSignal.VisibleInMultipleGraphView = signal.VisibleInMultiGraphView;
                xmlSignal.YAxisMinimumValue = signal.YAxisMinimumValue;
                xmlSignal.YAxisMaximumValue = signal.YAxisMaximumValue;
                xmlSignal.YAxisEnabledSingleGraphView = signal.YAxisEnabledSingleGraphView;
                xmlSignal.YAxisDragZoomEnabled = signal.YAxisDragZoomEnabled;

                //Storing datacursors
                xmlSingleDatacursor.DatacursorName = singleDatacursor.Name;
                xmlSingleDatacursor.DatacursorViewstate = "Single";

                xmlSingleDatacursor.DatacursorSingleViewPosition1 = singleDatacursor.Pointer1.Position;

                // Pointer2 is saved only for styles at or above Period's index 3, that is Period,
                // Peak-Peak, Frequency and Inverse-delta-Y; the other styles save Pointer1 alone.
                if(singleDatacursor.Style >= (Iocomp.Types.PlotDataCursorMultipleStyle)ui_menuItemCursorStylePeriod.Index) {
                    xmlSingleDatacursor.DatacursorSingleViewPosition2 = singleDatacursor.Pointer2.Position;
                }

                xmlSingleDatacursor.DatacursorSingleViewStyle = (int)singleDatacursor.Style;
                xmlSingleDatacursor.DatacursorVisible = _graphComponent.DatacursorVisible(signal, ViewState.Single);

                xmlMultiDatacursor.DatacursorName = multiDatacursor.Name;
                xmlMultiDatacursor.DatacursorViewstate = "Multi";
                xmlMultiDatacursor.DatacursorVisible = _graphComponent.DatacursorVisible(signal, ViewState.Multi);

                XMLConfigurations._graphTabConfig.GraphSignalsInUseList.Add(xmlSignal);

                XMLConfigurations._graphTabConfig.GraphDatacursorList.Add(xmlSingleDatacursor);
                XMLConfigurations._graphTabConfig.GraphDatacursorList.Add(xmlMultiDatacursor);
            }
        }

        /// <summary>
        /// Restores the state of all graph componenets
        /// </summary>
        /// <param name="XMLConfigurations">Reference to the object holding the configuration.</param>
        public void SetLoadedConfigurationToControl(ref cantrace_config XMLConfigurations) {
            // Starts from ClearData, so view, target and signals are reset before saved values are
            // applied. Each saved signal is looked up again in the databases by CAN id, software
            // channel, database name and signal name, then saved display settings overlay it.
            // Components are built next, after which saved cursors are matched by name to plot
            // cursors.
            ClearData();

            SetViewSate((ViewState)XMLConfigurations._graphTabConfig.VIEWSTATE);

            ui_plotSplitContainer.Panel2Collapsed = XMLConfigurations._graphTabConfig.COLLAPSEDSTATE;
            ui_plotSplitContainer.SplitterDistance = ui_plotSplitContainer.Width - XMLConfigurations._graphTabConfig.LEGENDWIDTH;

            ui_legendGridView.Columns[ui_legendColumnSignalName.Name].Width = XMLConfigurations._graphTabConfig.LEGENDNAMECOLUMNWIDTH;

            _targetMultiViewScrollSize = XMLConfigurations._graphTabConfig.TARGET_MULTIVIEW_SCROLLSIZE;

            foreach(ConfiguredSignalXml configuredSignal in XMLConfigurations._graphTabConfig.GraphSignalsInUseList) {
                CCanMessageObject canMessage = CanCommon.DataBasesManager.Instance.GetMessageFromMessageList(Convert.ToUInt32(configuredSignal.MessageCanIdentifier), Convert.ToInt32(configuredSignal.DatabaseAssignedChannel), configuredSignal.DatabaseName);
                CSignalObject signal = CanCommon.DataBasesManager.Instance.GetSignal(configuredSignal.DatabaseName, canMessage.STRMESSAGE, Convert.ToUInt32(configuredSignal.MessageCanIdentifier), Convert.ToInt32(configuredSignal.DatabaseAssignedChannel), configuredSignal.SignalName);

                DBCSignal importedSignal = new DBCSignal(configuredSignal.DatabaseName, Convert.ToInt32(configuredSignal.DatabaseAssignedChannel), canMessage, signal, configuredSignal);

                importedSignal.SignalShortName = configuredSignal.SignalShortName;
                importedSignal.SignalColor = Color.FromArgb(configuredSignal.SignalColorA, configuredSignal.SignalColorR, configuredSignal.SignalColorG, configuredSignal.SignalColorB);
                importedSignal.VisibleInSingleGraphView = configuredSignal.VisibleInSingleGraphView;
                importedSignal.VisibleInMultiGraphView = configuredSignal.VisibleInMultipleGraphView;
                // Equal saved limits, e.g. both 0, are treated as unset and the database range
                // dMinimum to dMaximum is used; any differing pair is kept.
                importedSignal.YAxisMinimumValue = configuredSignal.YAxisMinimumValue != configuredSignal.YAxisMaximumValue ? configuredSignal.YAxisMinimumValue : importedSignal.dMinimum;
                importedSignal.YAxisMaximumValue = configuredSignal.YAxisMinimumValue != configuredSignal.YAxisMaximumValue ? configuredSignal.YAxisMaximumValue : importedSignal.dMaximum;
                importedSignal.YAxisEnabledSingleGraphView = configuredSignal.YAxisEnabledSingleGraphView;
                importedSignal.YAxisDragZoomEnabled = configuredSignal.YAxisDragZoomEnabled;

                _configuredSignalList.Add(importedSignal);
            }

            InitializeSignalGraphComponents();

            foreach(ConfiguredDatacursorXml configuredDatacursor in XMLConfigurations._graphTabConfig.GraphDatacursorList) {
                foreach(PlotDataCursorChannel datacursor in ui_graphViewPlotComponent.DataCursors) {
                    if(datacursor.Name == configuredDatacursor.DatacursorName) {
                        // Single-view records carry style, both pointer positions and visibility;
                        // multi-view records carry visibility alone. Visible cursors are also
                        // added to the graph component's visible list for their view.
                        if(configuredDatacursor.DatacursorViewstate == "Single") {
                            datacursor.Style = (Iocomp.Types.PlotDataCursorMultipleStyle)configuredDatacursor.DatacursorSingleViewStyle;
                            datacursor.Pointer1.Position = configuredDatacursor.DatacursorSingleViewPosition1;
                            datacursor.Pointer2.Position = configuredDatacursor.DatacursorSingleViewPosition2;
                            datacursor.Visible = configuredDatacursor.DatacursorVisible;

                            if(datacursor.Visible) {
                                _graphComponent.AddDataCursorToVisibleList(datacursor, ViewState.Single);
                            }
                        } else {
                            datacursor.Visible = configuredDatacursor.DatacursorVisible;

                            if(datacursor.Visible) {
                                _graphComponent.AddDataCursorToVisibleList(datacursor, ViewState.Multi);
                            }
                        }
                    }
                }
            }

            UpdateUi();
            PopulateLegendListView();
            // Selection starts at the first name-sorted row.
            _signalConfigurationView.SelectedItemInLegend = 0;

            if(ui_legendGridView.Rows.Count > 0) {
                ui_legendGridView.Rows[_signalConfigurationView.SelectedItemInLegend].Selected = true;
            }
        }

        #endregion

        #region ICANDataGUIInterface Members

        /// <summary>
        /// CANtrace will call this method every time a new CAN frame is received or sent
        /// </summary>
        /// <param name="CanMessage">The CAN message received  or sent</param>
        public void SendCANFrame(CanMessageData CanMessage) {
            // With no signals configured the frame is dropped, not even buffered. Otherwise the
            // configured-signal list for the frame's id and channel is found or built under
            // lock(this), the frame is buffered when it carries a configured signal and is not an
            // error frame, and each signal whose multiplexor matches is decoded and added to the
            // graph when its time is newer than the last one plotted.
            if(_configuredSignalList.Count == 0) { //If there are no signals assigned to the control, return.
                return;
            }

            List<ExtendedSignalObject> extendedSignalList;

            lock(this) {
                // Cache key example: id 291 on channel 1 gives "2911".
                if(!_databaseSignalCache.TryGetValue(CanMessage.CanId_32bit.ToString() + CanMessage.SoftwareChannel.ToString(), out extendedSignalList)) {
                    CCanMessageObject canMessage = CanCommon.DataBasesManager.Instance.GetMessageFromMessageList(CanMessage.CanId_32bit, CanMessage.SoftwareChannel);
                    extendedSignalList = new List<ExtendedSignalObject>();

                    // Every database signal of the message is keyed the same way configured
                    // signals are, and only those whose key equals a configured signal's key are
                    // kept.
                    for(int signalId = 0; signalId < canMessage.getSignalCount(); signalId++) {
                        ExtendedSignalObject extendedSignalObject;
                        extendedSignalObject.SignalObject = CanCommon.DataBasesManager.Instance.GetSignal(CanMessage.CanId_32bit,
                                                                                                          CanMessage.SoftwareChannel,
                                                                                                          signalId);

                        extendedSignalObject.SignalUniqueIdentifier = DBCSignal.GetUniqueKey(CanMessage.SoftwareChannel,
                                                                                             CanCommon.DataBasesManager.Instance.GetDatabaseName(CanMessage.CanId_32bit, CanMessage.SoftwareChannel),
                                                                                                canMessage.STRMESSAGE,
                                                                                                extendedSignalObject.SignalObject.SignalName,
                                                                                                extendedSignalObject.SignalObject.isMultiplexed,
                                                                                                extendedSignalObject.SignalObject.MultiplexorValue);


                        foreach(DBCSignal configuredSignal in _configuredSignalList) {
                            if(extendedSignalObject.SignalUniqueIdentifier == configuredSignal.SignalUniqueIdentifier) {
                                extendedSignalList.Add(extendedSignalObject);
                            }
                        }
                    }

                    _databaseSignalCache.Add(CanMessage.CanId_32bit.ToString() + CanMessage.SoftwareChannel.ToString(), extendedSignalList);
                }
            }

            // Only frames that feed at least one configured signal enter the ring buffer, so log
            // export contains just those frames.
            if(extendedSignalList.Count > 0 && !CanMessage.isErrorFrame) {
                AddLineToBuffer(new CanMessageData(CanMessage));
            }

            foreach(ExtendedSignalObject extendedSignalObject in extendedSignalList) { //Signals that should be added to the graph
                if(CheckMultiplexedSignal(extendedSignalObject, CanMessage)) {
                    var dataValue = GetSignalYValue(extendedSignalObject, CanMessage);

                    // Values are added only for keys the graph component currently holds.
                    if(_graphComponent.GetSignalComponentUniqueIdentifiers().Contains(extendedSignalObject.SignalUniqueIdentifier)) {

                        // A signal's first value is compared against -1, so any non-negative time
                        // is plotted; after that equal or earlier times are skipped, e.g. times
                        // 1.00, 1.00, 1.02 plot the first and third, while the legend values still
                        // refresh.
                        if(!_previousTimeStamp.ContainsKey(extendedSignalObject.SignalUniqueIdentifier)) {
                            _previousTimeStamp[extendedSignalObject.SignalUniqueIdentifier] = -1;
                        }
                        if(_previousTimeStamp[extendedSignalObject.SignalUniqueIdentifier] < CanMessage.Time) {
                            _graphComponent.AddSignalValue(extendedSignalObject.SignalUniqueIdentifier, CanMessage.Time, dataValue);

                            _previousTimeStamp[extendedSignalObject.SignalUniqueIdentifier] = CanMessage.Time;
                        }

                        UpdateGridView(extendedSignalObject.SignalUniqueIdentifier);
                    }
                }
            }
        }

        /// <summary>
        /// Check if the propped message is a valid value from the multiplexed signal
        /// </summary>
        private bool CheckMultiplexedSignal(ExtendedSignalObject signal, CanMessageData CanMessage) {
            // Non-multiplexed signals pass at once. Otherwise the multiplexor signal is decoded
            // from the same payload with invariant culture and compared with the value this signal
            // belongs to; a signal for multiplexor value 2 is decoded only from frames whose
            // multiplexor reads 2.
            if(!signal.SignalObject.isMultiplexed) {
                return true;
            }

            uint multiplexorValue = Convert.ToUInt32(_dataPresenter.GetDataPresentated(signal.SignalObject.MultiplexorSignal, CanMessage.CanData, CultureInfo.InvariantCulture));
            return signal.SignalObject.MultiplexorValue == multiplexorValue;
        }


        /// <summary>
        /// Decodes the physical value as text and parses it back with invariant culture, so the
        /// decimal separator reads the same under any system locale.
        /// </summary>
        private double GetSignalYValue(ExtendedSignalObject signal, CanMessageData CanMessage) {
            return Convert.ToDouble(_dataPresenter.GetDataPresentated(signal.SignalObject, CanMessage.CanData, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Updates the gridview's columns that displays each signals current value, min and max.
        /// </summary>
        private void Timer_Tick(object sender, EventArgs e) {
            // Disables controls if grid is empty.
            if(ui_legendGridView.RowCount == 0) {
                ui_trackingResumeButton.Enabled = false;
                ui_trackingPauseButton.Enabled = false;

                return;
            }

            // The tracking buttons follow the graph's tracking state on each tick, so a pause made
            // through SetPause or the export shows up within 200 ms.
            bool tracking = _graphComponent.GetTracking();

            ui_trackingResumeButton.Enabled = !tracking;
            ui_trackingPauseButton.Enabled = tracking;

            foreach(DBCSignal signal in _configuredSignalList) {              // Update Legend Min/Max
                foreach(DataGridViewRow row in ui_legendGridView.Rows) {
                    if(row.Tag?.ToString() == signal.SignalUniqueIdentifier) {
                        // Min and max cells keep their last text while a signal is hidden in the
                        // current view, but the Value cell is blanked; cells are written only when
                        // their text differs, which avoids redundant cell updates each tick.
                        bool visibleInGraphView = _currentViewState == ViewState.Single ? signal.VisibleInSingleGraphView : signal.VisibleInMultiGraphView;

                        string minString = signal.CurrentMinimumValue.ToString();
                        string maxString = signal.CurrentMaximumValue.ToString();
                        string currentValueString = $"{signal.CurrentValue}" ?? string.Empty;
                        string tableValue = visibleInGraphView ? currentValueString : string.Empty;

                        if(visibleInGraphView) {
                            if(row.Cells[_minColumnIndex].Value.ToString() != minString) {
                                row.Cells[_minColumnIndex].Value = minString;
                            }

                            if(row.Cells[_maxColumnIndex].Value.ToString() != maxString) {
                                row.Cells[_maxColumnIndex].Value = maxString;
                            }
                        }

                        if(row.Cells[_valueColumnIndex].Value.ToString() != tableValue) {
                            row.Cells[_valueColumnIndex].Value = tableValue;
                        }

                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Called per decoded value from SendCANFrame: copies the graph component's last, minimum
        /// and maximum values into the signal object, from where Timer_Tick moves them into the
        /// legend. The grid itself is not touched here.
        /// </summary>
        public void UpdateGridView(string signalUniqueIdentifier) {
            foreach(DBCSignal signal in _configuredSignalList) {
                if(signal.SignalUniqueIdentifier == signalUniqueIdentifier) {
                    signal.CurrentValue = _graphComponent.GetLastValue(signal.SignalUniqueIdentifier);
                    signal.CurrentMinimumValue = _graphComponent.GetMinValue(signal.SignalUniqueIdentifier);
                    signal.CurrentMaximumValue = _graphComponent.GetMaxValue(signal.SignalUniqueIdentifier);
                    break;
                }
            }

        }

        /// <summary>
        /// CANtrace will call this method every statistic call back time with bus statistic information
        /// </summary>
        /// <param name="CANBusStatisticInfo">Struct containing the bus statistics</param>
        public void SendCANBusStatistic(CanBusStatisticInfo CANBusStatisticInfo) {
            // Do nothing here
        }

        /// <summary>
        /// CANtrace will call this method when the control should respond to the changes made in the Connect button.
        /// </summary>
        /// <param name="isOnBus">Indicator whether the bus is on or off</param>
        public void SetCtrlOnOffBusState(bool isOnBus) {
            // Bus on wipes plotted data, the ring buffer and per-signal timestamps, clears every
            // plot channel, resumes tracking and starts the legend timer; bus off stops the timer
            // and disables both tracking buttons while plotted data stays.
            ui_trackingResumeButton.Enabled = false;

            if(isOnBus) {
                _graphComponent.ClearData();
                ClearBuffer();

                ResetTimeStamp();

                foreach(PlotChannelTrace channel in ui_graphViewPlotComponent.Channels) {
                    channel.Clear();
                }

                ui_trackingPauseButton.Enabled = true;
                _graphComponent.ResumeTracking();
                _timer.Start();
            } else {
                ui_trackingPauseButton.Enabled = false;
                _timer.Stop();
            }
        }

        /// <summary>
        /// CANtrace will call this method when the Transmit Pause button has been pressed
        /// </summary>
        /// <param name="isPaused">Indicator whether transmission is paused or not. This will normally not be used by this control</param>
        public void SetPause(bool isPaused) {
            // Pauses or resumes plotting; the ring buffer keeps filling, since SendCANFrame does
            // not check the tracking state.
            if(isPaused) {
                _graphComponent.PauseTracking();
            } else {
                _graphComponent.ResumeTracking();
            }
        }

        /// <summary>
        /// CANtrace will call this method when it needs to know whether this control contains a DBCSignalList or not
        /// </summary>
        public bool IsContainingDBCSignalList() {
            // True whenever the list reference is set, even for an empty list.
            return _configuredSignalList != null;
        }

        /// <summary>
        /// CANtrace will call this method when a transmit list should be passed from CANtrace to this control
        /// </summary>
        /// <param name="signalList">The list to be passed</param>
        public void SetDBCSignalList(List<DBCSignal> signalList) {
            // Stores the caller's list object itself, under the same lock as frame handling, and
            // clears the lookup cache; the legend rows are not rebuilt here.
            lock(this) {
                _databaseSignalCache.Clear();
                _configuredSignalList = signalList;
            }
            UpdateGraphComponents();
            UpdateUi();
        }

        /// <summary>
        /// CANtrace will call this method when this control should pass the current configuration list to another control of similar type
        /// </summary>
        public List<DBCSignal> GetDBCSignalList() {
            // Returns the live list, so the caller sees and can change the signals this control
            // plots.
            return _configuredSignalList;
        }

        /// <summary>
        /// CANtrace call this method to make this control context menu visible
        /// </summary>
        /// <param name="value">Visible or not</param>
        public void SetMenuItemVisible(bool value) {
            // Hides or shows the Graph menu the host received from GetContextMenu.
            _graphMenu.Visible = value;
        }

        /// <summary>
        /// CANtrace will call this method to get the name of this control for display in a drop-down list
        /// </summary>
        public string getName() {
            return _controlName;
        }

        /// <summary>
        /// CANtrace will call this method when it needs to display some info in the status bar
        /// </summary>
        public string GetStatusBarInfo() {
            return String.Empty;
        }

        /// <summary>
        /// CANtrace will call this method to refresh the control
        /// </summary>
        public void RefreshControlData() {
            // Do nothing here
        }

        /// <summary>
        /// CANtrace will call this method to provide a control list to this control
        /// </summary>
        /// <param name="getControlList">Pointer to a function to be used when connecting to CANtrace's control list</param>
        public void SetControlListHandle(ControlListDelegate getControlList) {
            // Do nothing here
        }

        /// <summary>
        /// CANtrace will call this method to determine whether HEX or DEC should be used in this control
        /// </summary>
        /// <param name="value">The new base value</param>
        public void SetNumberBase(int value) {
            // Do nothing here
        }

        /// <summary>
        /// CANtrace will call this method when application is closing and all sending threads should be killed
        /// </summary>
        public void KillAllSendingThreads() {
            // Do nothing here
        }

        /// <summary>
        /// CANtrace will call this method to supply a pointer to the object counting the bus load.
        /// </summary>
        /// <param name="_statisticCounter">Pointer to the bus load counter</param>
        public void SetCounter(StatisticCounter _statisticCounter) {
            // This object may not use the bus load counter
        }

        /// <summary>
        /// CANtrace calls this method to toggle between CAN and CAN FD frame format representation
        /// </summary>
        /// <param name="setFDf">array with all possible flags of received frames</param>
        public void SetFDFormatindicator(bool[] setFDf) {
            // FD messages are not supported
        }

        #endregion
    }
}
