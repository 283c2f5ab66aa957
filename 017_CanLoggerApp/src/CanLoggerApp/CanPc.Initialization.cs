/*
 * Builds the main window and the program entry point, then keeps tab layout, menus and GUI
 * controls in step with one another. The constructor creates the configuration, the tab grid and
 * float manager, the send helper, the device list and the protocol engines. It then binds each
 * data control to shared callbacks and restores the last project path from the registry. Main
 * allows only one running instance, parses command-line arguments into static fields and runs the
 * form. Later handlers pass statistics, signal-copy requests, menu shortcuts and split or float
 * commands to the controls and windows on the active tab pages.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using CANLib;
using GUILib;
using System.Runtime.InteropServices;
using System.IO;
using System.Drawing;
using System.Drawing.Text;
using Microsoft.Win32;
using System.Linq;
using CanCommon;
using System.Xml.XPath;
using DBCMessageLogger;
using J1939;
using LoadLogFileCANLib;
using Lormetro.Util;
using System.Windows.Forms.VisualStyles;
using System.Threading;
using System.Diagnostics;
using System.Reflection;
using ConfigurationXMLParser;

namespace CanLoggerApp
{
    public partial class CanPc : Form
    {
        /// <summary>
        /// Shows if sending is possible... All nodes aren't busoff.
        /// </summary>
        private bool _possibleToGoOnBus = true;
        /// <summary>
        /// Sixteen chip-state slots, indexed 0 to 15; the array reference is readonly but its
        /// elements are not.
        /// </summary>
        private readonly CANLib.ECHIPSTATE[] _channelChipStates = new CANLib.ECHIPSTATE[16];
        private Mutex channelSyncMutex = new Mutex(false);
        /// <summary>
        /// For computing per-channel CAN bus statisticts.
        /// </summary>
        private StatisticCounter _statisticCounter = new StatisticCounter();
        /// <summary>
        /// Created at field initialisation, so it exists before the constructor sets its expiry
        /// callback and before RefreshLicenseStatus queries it.
        /// </summary>
        private License _hardwareLicense = new License();
        private PrivateFontCollection pfc = new PrivateFontCollection();

        /// <summary>
        /// Max length of the pause buffer.
        /// </summary>
        int _pauseMaxLength = 500000;

        /// <summary>
        /// Stays empty unless the registry holds a path to an existing file; an empty value is what
        /// the constructor passes on when no project is known.
        /// </summary>
        string _projectFilePath = string.Empty;
        string _defaultFilePath = "";

        /// <summary>
        /// Resolves to the Documentation\site folder under the application's base directory, fixed
        /// when the form is created.
        /// </summary>
        private readonly string helpBaseDir = System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "Documentation", "site");

        public CanPc()
        {
            // The splash screen runs StartSplash on its own thread so the rest of construction can
            // continue in parallel.
            try
            {
                // Set the Cursor of CANtrace to WaitCursor for the duration of initialization.
                this.Cursor = Cursors.WaitCursor;
                System.Threading.Thread splashThread = new System.Threading.Thread(new System.Threading.ThreadStart(StartSplash));
                splashThread.Start();
            }
            catch (ObjectDisposedException ode) 
            {
                // A disposed-object failure while starting the splash is only logged, and
                // construction carries on.
                log.Error("Splash error", ode);
            }

            InitializeComponent();

            // Resolves to a CANtrace folder inside the user's Personal folder, created on first
            // run so the configuration below has a directory to use.
            _defaultFilePath = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\\CANtrace";
            if (!Directory.Exists(_defaultFilePath))
            {
                Directory.CreateDirectory(_defaultFilePath);
            }

            // load necessary substructures
            _dbcMessageLogger = new DBCMessageLogger.DBCMessageLogger();
            _fileLogger = new DBCMessageLogger.FileLogger();

            _config = new ConfXMLFileDef.cantrace_config(_defaultFilePath);
            // _savedConfig is built from the log section of the freshly created _config.
            _savedConfig = new ConfXMLFileDef.cantrace_config(_config.log);

            // Captures the designer's tab pages in their original order before the grid and float
            // manager take ownership of them; menus and layout saving later walk this list.
            _tabPageOrder = new List<TabPage>();
            foreach (TabPage page in ui_tabControl.TabPages)
            {
                _tabPageOrder.Add(page);
            }
            // The grid must exist before the float manager, which receives it, and both must exist
            // before UpdateFloatButtons and UpdateSplitButton, which read from both.
            _tabGrid = CreateTabGrid();
            _floatManager = new TabFloatManager(_tabGrid, _tabPageOrder, this);
            _floatManager.FloatingStateChanged += FloatManager_FloatingStateChanged;
            _floatManager.FloatingKeyDown += CanPc_KeyDown;
            // Lets floating windows run main-menu shortcuts through ProcessMainMenuShortcut.
            _floatManager.CommandKeyHandler = ProcessMainMenuShortcut;
            UpdateFloatButtons();
            UpdateSplitButton();
            CreateSplitMenuIcons();

            // The delegate is kept in a field and then handed to the license object, which calls
            // it on expiry.
            _onLicenseExpiredDelegate = LicenseExpired;
            _hardwareLicense.OnLicenseExpired = _onLicenseExpiredDelegate;
            _DeviceUnpluggedDelegate = DeviceUnplugged;
            _statisticConverter = new StatisticConverter();
            // _CANDevicesList is assigned in InizialiseHWSettings, which runs further down; the send
            // helper is given the list there.
            _sendHelper = new SendHardwareGlue(_CANDevicesList);
            _sendHelper.ErrorHaltRequestEvent += ErrorHalt;
            _sendHelper.ErrorOccurdEvent += showErrorMessageWithInvoke;

            _statisticCounter.NewStatisticInfo += _statisticCounter_NewStatisticInfo;
            // The queue is created empty here; the number only sizes its initial storage.
            _pauseBuffer = new Queue<CANLib.CanMessageData>(_pauseMaxLength);

            _playbackStatusTimer = new System.Windows.Forms.Timer();
            _playbackStatusTimer.Interval = 250;
            // Polls playback status four times a second on the UI thread, since a Forms timer
            // ticks on the message loop.
            _playbackStatusTimer.Tick += (sender, e) => { UpdatePlaybackStatus(); };
            _playbackStatusTimer.Start();

            // One chained assignment clears LoggingToFile, marks logging inactive in the config
            // and unchecks the menu item, all with the same false value.
            ui_loggingEnabledMenuItem.Checked = _config.log.LoggingActive = LoggingToFile = false;
            NumberBase = 16;

            this.Cursor = Cursors.Default; // Set the Cursor of CANtrace back to Default when the CANtrace has been initialized.

            // All drivers are initialised before the device list is built and before the send
            // helper receives that list on the next lines.
            DeviceManager.Instance.InitializeAllDrivers();
            InizialiseHWSettings();
            // InizialiseHWSettings replaced _CANDevicesList with a new list, so the send helper is
            // given the new reference here.
            _sendHelper.SetCanDeviceList(_CANDevicesList);
            // Must follow the send helper setup, because each protocol engine's outgoing messages
            // are wired to _sendHelper.
            InitializeProtocolAddins();
            // Each bound control adds its own main-menu entry just before the View menu, so the
            // entries appear in this binding order: trace, send, data, graph, statistic, node
            // scanner.
            BindControlWithMainWindowCallbacks(ui_TraceListView);
            BindControlWithMainWindowCallbacks(ui_sendGridView);
            BindControlWithMainWindowCallbacks(ui_dataListView);
            BindControlWithMainWindowCallbacks(ui_graphCtrl);
            BindControlWithMainWindowCallbacks(ui_statisticView);
            BindControlWithMainWindowCallbacks(ui_canOpenNodeScanner);
            // Runs after all bindings have hidden every control's menu entry, and shows only those
            // of the selected docked tab.
            InitializeVisibleMenuItem();

            // Read from Registry (ProjectFileName)
            try
            {
                // Opened read-only; a null result means the key does not exist yet.
                RegistryKey registryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\Example Vendor\\CANtrace\\ProjectFileName", false);

                if (registryKey != null)
                {
                    string projectFilePath;
                    // GetValue returns null when the value is missing; File.Exists returns false
                    // for null, so that case also ends with an empty path.
                    projectFilePath = (String)registryKey.GetValue("ProjectFileName");

                    // A stored path is kept only if the file still exists; e.g. a project that was
                    // deleted since the last run resets the path to empty.
                    if (projectFilePath == string.Empty || !File.Exists(projectFilePath))
                    {
                        _projectFilePath = string.Empty;
                    }
                    else
                    {
                        _projectFilePath = projectFilePath;
                    }
                }
                else
                {
                    // The key is created on first run and seeded with the current path, which is
                    // empty at this point.
                    registryKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\\Example Vendor\\CANtrace\\ProjectFileName", RegistryKeyPermissionCheck.ReadWriteSubTree);
                    registryKey.SetValue("ProjectFileName", _projectFilePath);
                }
            }
            catch (Exception ex)
            {
                // On any registry failure the path falls back to empty and the user sees the
                // error, but construction continues.
                log.Error("An exception occurred when reading/creating registry for ProjectFileName!", ex);
                _projectFilePath = string.Empty;
                ModernMessageBox.Show(" CANtrace couldn't read/create registry key. " + ex.ToString(),
                "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            // Called even when the path is empty, so the window title is always set.
            UpdateProjectFileNameAndAppTitle(_projectFilePath);
            RefreshLicenseStatus();
            // Runs after the device list and all control bindings exist, so every control can be
            // told which channels are available.
            InformAvailableChannelsToAllControls();
            InitializeToolbarEventsFromSubmodules();
            SetFontSizeWhenOpeningCANtrace();
            InitializeScripting();
        }
        
        #region Event Handlers and Initializer

        private void InitializeToolbarEventsFromSubmodules()
        {
            // Connects the trace view's toolbar events (view mode, grids, colors, time mode,
            // interpretation, loaded controls) to handlers on this form.
            ui_TraceListView.ViewModeChangedToFixed += CTraceListView_ViewModeChangedToFixed;
            ui_TraceListView.ViewModeChangedToScroll += CTraceListView_ViewModeChangedToScroll;
            ui_TraceListView.ShowGridsChanged += CTraceListView_ShowGridsChanged;
            ui_TraceListView.ShowColorsChanged += CTraceListView_ShowColorsChanged;
            ui_TraceListView.TimeModeChanged += CTraceListView_TimeModeChanged;
            ui_TraceListView.InterpretationChangedToCANopen += CTraceListView_InterpretationChangedToCANopen;
            ui_TraceListView.InterpretationChangedToJ1939 += CTraceListView_InterpretationChangedToJ1939;
            ui_TraceListView.InterpretationChangedToNone += CTraceListView_InterpretationChangedToNone;
            ui_TraceListView.LoadedNewControls += CTraceListView_LoadedNewControls;

            ui_dataListView.FontChangedToLarge += DataListView_FontChangedToLarge;
            ui_dataListView.FontChangedToNormal += DataListView_FontChangedToNormal;
        }

        /// <summary>
        /// Gets the title of the application assembly
        /// </summary>
        /// <returns>Title of the application</returns>
        private string GetAssemblyTitle()
        {
            // Reads the AssemblyTitleAttribute from the executing assembly and returns its Title.
            var attribute = Attribute.GetCustomAttribute(Assembly.GetExecutingAssembly(), typeof(AssemblyTitleAttribute));
            var name = ((AssemblyTitleAttribute)attribute).Title;
            return name;
        }


        /// <summary>
        /// Initialize protocol engine event binding to make it can send CAN message to hardwares.
        /// </summary>
        private void InitializeProtocolAddins()
        {
            // Builds a fresh engine list each call; J1939 is the only engine added.
            _protocolEngineList = new List<CANLib.IProtocolEngine>();
            _protocolEngineList.Add(new J1939ProtocolEngine());
            foreach (var protocolEngine in _protocolEngineList)
            {
                // Messages an engine produces for internal use go through ProcessNewMessage, while
                // messages meant for the bus go to the send helper for the hardware devices.
                protocolEngine.NewInternalCanMessageEvent += new NewCanMsgDelegate(ProcessNewMessage);

                protocolEngine.NewExternalCanMessageEvent += new NewCanMsgDelegate(_sendHelper.OnSendCanMessage);
            }
        }

        /// <summary>
        /// Binding the sendCANFrame and getControlList events to every GUI controls that required so.
        /// </summary>
        /// <param name="ctrl"></param>
        private void BindControlWithMainWindowCallbacks(ICANDataGUIInterface ctrl)
        {
            // Passes _getControlList so the control can ask the form for the other controls that
            // hold a DBC signal list.
            ctrl.SetControlListHandle(_getControlList);

            ctrl.NewCanFrameToSendEvent += _sendHelper.OnSendCanMessage;

            ctrl.NewCopySignalsEvent += guiInterface_NewCopySignalsEvent;

            ctrl.RequireChipStateEvent += guiInterface_RequireChipStateEvent;

            ctrl.SetCounter(_statisticCounter);

            // Every control's menu entry starts hidden; InitializeVisibleMenuItem and tab
            // switching decide which ones show.
            ctrl.SetMenuItemVisible(false);
            ToolStripMenuItem item = ctrl.GetMainMenuItem();
            if (item != null)
            {
                // Each entry is inserted at the View menu's current index, which pushes View one
                // place right, so entries stay in binding order ahead of it.
                this.mainMenu1.Items.Insert(this.mainMenu1.Items.IndexOf(this.ui_viewMenu), item);
            }
        }

        /// <summary>
        /// Initialize visible control items in main menu for the selected tab.
        /// </summary>
        private void InitializeVisibleMenuItem()
        {
            TabPage tabSelected = SelectedDockedTab();
            if (tabSelected != null)
            {
                // Only direct children of the tab page are checked, so nested controls do not get
                // their menu entries shown.
                foreach (Control ctrl in tabSelected.Controls)
                {
                    if (ctrl is ICANDataGUIInterface)
                    {
                        (ctrl as ICANDataGUIInterface).SetMenuItemVisible(true);
                    }
                }
            }
        }

        private TabPage SelectedDockedTab()
        {
            // Falls back to the plain tab control while the grid has not been created yet.
            if (_tabGrid == null)
            {
                return ui_tabControl.SelectedTab;
            }
            return _tabGrid.SelectedTab;
        }

        private TabGrid CreateTabGrid()
        {
            // The grid takes the tab control's old child index, so docking and layout order among
            // the form's controls stay as they were.
            int oldIndex = Controls.GetChildIndex(ui_tabControl);
            var grid = new TabGrid(ui_tabControl, _tabPageOrder, CreateTabGridSection)
            {
                Name = "ui_tabGrid",
                Dock = DockStyle.Fill
            };
            Controls.Add(grid);
            Controls.SetChildIndex(grid, oldIndex);
            grid.TabsChanged += TabGrid_TabsChanged;
            grid.ActiveSectionChanged += TabGrid_ActiveSectionChanged;
            return grid;
        }

        private TabControl CreateTabGridSection()
        {
            // Each new grid section copies font, draw mode, hot tracking and cursor from the
            // designer tab control, so all sections look alike and share one selection handler.
            var section = new ModernTabControl
            {
                Font = ui_tabControl.Font,
                DrawMode = ui_tabControl.DrawMode,
                HotTrack = ui_tabControl.HotTrack,
                Cursor = ui_tabControl.Cursor
            };
            section.SelectedIndexChanged += tabControl_SelectedIndexChanged;
            return section;
        }

        private void TabGrid_TabsChanged(object sender, EventArgs e)
        {
            UpdateFloatButtons();
            UpdateSplitButton();
            UpdateSectionHighlight();
            // Layout is suspended while SwitchTab swaps menu entries, so the menu is laid out once
            // afterwards.
            mainMenu1.SuspendLayout();
            SwitchTab();
            mainMenu1.ResumeLayout();
        }

        private void TabGrid_ActiveSectionChanged(object sender, EventArgs e)
        {
            UpdateSectionHighlight();
            mainMenu1.SuspendLayout();
            SwitchTab();
            mainMenu1.ResumeLayout();
        }

        private void UpdateSectionHighlight()
        {
            foreach (TabControl section in _tabGrid.Sections)
            {
                if (!(section is ModernTabControl tabControl))
                {
                    continue;
                }
                // In Single mode no section is highlighted; in split modes only the active section
                // is, matched by reference.
                tabControl.Highlighted = _tabGrid.Mode != TabGridMode.Single
                    && ReferenceEquals(section, _tabGrid.ActiveSection);
            }
        }

        private static string SplitIcon(TabGridMode mode)
        {
            switch (mode)
            {
                // Each split mode maps to one icon-font glyph; any other mode falls to the default
                // glyph.
                case TabGridMode.TwoVertical: return "\U000FFF8D";
                case TabGridMode.TwoHorizontal: return "\uE9DC";
                case TabGridMode.Four: return "\uF088";
                default: return "\uE3C6";
            }
        }

        private void UpdateSplitButton()
        {
            ui_buttonSplitMode.Text = SplitIcon(_tabGrid.Mode);
            // The toolbar is invalidated so the new glyph is redrawn straight away.
            toolStripMainForm.Invalidate();
        }

        private void CreateSplitMenuIcons()
        {
            // One icon font at size 14 renders the glyph for all four split items and is disposed
            // after the loop; the bitmaps stay owned by the menu items.
            using (Font font = MaterialIconFont.Create(14))
            {
                foreach (ToolStripMenuItem item in new[]
                {
                    ui_splitSingleMenuItem, ui_splitTwoMenuItem,
                    ui_splitTwoHorizontalMenuItem, ui_splitFourMenuItem
                })
                {
                    // Each glyph is drawn centred into a 20 by 20 bitmap with anti-aliased text.
                    var bitmap = new Bitmap(20, 20);
                    using (Graphics graphics = Graphics.FromImage(bitmap))
                    {
                        graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit;
                        using (var format = new StringFormat
                        {
                            Alignment = StringAlignment.Center,
                            LineAlignment = StringAlignment.Center
                        })
                        using (var brush = new SolidBrush(ModernColors.SoftBlack))
                        {
                            graphics.DrawString(SplitIcon(SplitModeOf(item)), font, brush,
                                new RectangleF(0, 0, 20, 20), format);
                        }
                    }
                    item.Image = bitmap;
                    // Scaling is turned off so the toolstrip does not resize the 20 by 20 bitmap.
                    item.ImageScaling = ToolStripItemImageScaling.None;
                }
            }
        }

        private void ui_buttonSplitMode_DropDownOpening(object sender, EventArgs e)
        {
            // Each time the drop-down opens, the item for the current mode is checked and only the
            // modes the grid reports as usable are enabled.
            foreach (ToolStripMenuItem item in new[]
            {
                ui_splitSingleMenuItem, ui_splitTwoMenuItem,
                ui_splitTwoHorizontalMenuItem, ui_splitFourMenuItem
            })
            {
                TabGridMode mode = SplitModeOf(item);
                item.Checked = mode == _tabGrid.Mode;
                item.Enabled = _tabGrid.CanUseMode(mode);
            }
        }

        private void ui_splitModeMenuItem_Click(object sender, EventArgs e)
        {
            _tabGrid.SetMode(SplitModeOf((ToolStripMenuItem)sender));
        }

        /// <summary>
        /// Matched by reference; any item other than the three named ones, including the
        /// single-mode item, maps to Single.
        /// </summary>
        private TabGridMode SplitModeOf(ToolStripMenuItem item)
        {
            if (ReferenceEquals(item, ui_splitTwoMenuItem))
            {
                return TabGridMode.TwoVertical;
            }
            if (ReferenceEquals(item, ui_splitTwoHorizontalMenuItem))
            {
                return TabGridMode.TwoHorizontal;
            }
            if (ReferenceEquals(item, ui_splitFourMenuItem))
            {
                return TabGridMode.Four;
            }
            return TabGridMode.Single;
        }

        private IList<TabPage> ActiveTabPages()
        {
            // Before the float manager exists, every page of the designer tab control counts as
            // active.
            if (_floatManager == null)
            {
                return ui_tabControl.TabPages.Cast<TabPage>().ToList();
            }
            return _floatManager.ActivePages();
        }

        private void FloatManager_FloatingStateChanged(object sender, EventArgs e)
        {
            UpdateFloatButtons();
            UpdateViewMenuEnabled();
            mainMenu1.SuspendLayout();
            SwitchTab();
            mainMenu1.ResumeLayout();
        }

        /// <summary>
        /// Disables the view menu while it is locked on bus
        /// or while any tab window floats.
        /// </summary>
        private void UpdateViewMenuEnabled()
        {
            // Both conditions must be clear for the View menu to be enabled; e.g. with no bus lock
            // but one floating window it stays disabled.
            ui_viewMenu.Enabled = !_viewMenuLockedOnBus && !_floatManager.HasFloatingPages;
        }

        private void UpdateFloatButtons()
        {
            // Floating needs at least one docked page, and Dock All needs at least one floating
            // page.
            bool hasTabs = _tabGrid.DockedPages.Count > 0;
            ui_buttonFloatCurrentTab.Enabled = hasTabs;
            ui_buttonFloatAllTabs.Enabled = hasTabs;
            ui_buttonDockAllTabs.Enabled = _floatManager.HasFloatingPages;
            toolStripMainForm.Invalidate();
        }

        private void SaveTabLayout(ConfXMLFileDef.cantrace_config xmlParser)
        {
            xmlParser._tabGrid.MODE = (int)_tabGrid.Mode;
            xmlParser._tabGrid.SPLITX = _tabGrid.SplitX;
            xmlParser._tabGrid.SPLITY = _tabGrid.SplitY;
            // A page not in any grid section gets its dock section from the float manager, which
            // covers pages that are floating at save time.
            foreach (TabPage page in _tabPageOrder)
            {
                int section = _tabGrid.SectionIndexOf(page);
                if (section < 0)
                {
                    section = _floatManager.GetDockSection(page);
                }
                // Section 0 and negative indexes are not written, so only pages placed beyond the
                // first section get an entry in SECTIONS.
                if (section > 0)
                {
                    xmlParser._tabGrid.SECTIONS[page.Name] = section;
                }
            }
            foreach (FloatingLayoutEntry entry in _floatManager.GetLayout())
            {
                xmlParser._floatingWindows.WINDOWS.Add(
                    new floating_window(entry.PageName, entry.Bounds, entry.Maximized, entry.Floating));
            }
        }

        private void LoadTabLayout(ConfXMLFileDef.cantrace_config xmlConfigurations)
        {
            // Every page is docked first, the grid layout is applied next, and floating windows
            // are restored last from the saved entries.
            _floatManager.DockAll();
            _tabGrid.ApplyLayout(
                (TabGridMode)xmlConfigurations._tabGrid.MODE,
                xmlConfigurations._tabGrid.SPLITX,
                xmlConfigurations._tabGrid.SPLITY,
                xmlConfigurations._tabGrid.SECTIONS);
            _floatManager.ApplyLayout(xmlConfigurations._floatingWindows.WINDOWS
                .Select(w => new FloatingLayoutEntry(w.PAGENAME, w.BOUNDS, w.MAXIMIZED, w.FLOATING)));
        }

        private void ui_buttonFloatCurrentTab_Click(object sender, EventArgs e)
        {
            TabPage page = SelectedDockedTab();
            if (page != null)
            {
                _floatManager.Float(page);
            }
        }

        private void ui_buttonFloatAllTabs_Click(object sender, EventArgs e)
        {
            _floatManager.FloatAll();
        }

        private void ui_buttonDockAllTabs_Click(object sender, EventArgs e)
        {
            _floatManager.DockAll();
        }

        private void ui_resetFloatingLayoutMenuItem_Click(object sender, EventArgs e)
        {
            _floatManager.ResetLayout();
        }

        private void ui_floatingMenu_DropDownOpening(object sender, EventArgs e)
        {
            bool hasTabs = _tabGrid.DockedPages.Count > 0;
            ui_floatCurrentTabMenuItem.Enabled = hasTabs;
            ui_floatAllTabsMenuItem.Enabled = hasTabs;
            ui_dockAllTabsMenuItem.Enabled = _floatManager.HasFloatingPages;

            ToolStripItemCollection items = ui_floatingMenu.DropDownItems;
            // Everything after the separator is the generated tab list; e.g. separator at index 4
            // and 8 items means items 5 to 7 are removed from the end and disposed.
            int tabsStartIndex = items.IndexOf(ui_floatingMenuSeparator) + 1;
            while (items.Count > tabsStartIndex)
            {
                ToolStripItem item = items[items.Count - 1];
                items.RemoveAt(items.Count - 1);
                item.Dispose();
            }
            IList<TabPage> activePages = ActiveTabPages();
            // Walks _tabPageOrder rather than the active list, so the menu keeps the original tab
            // order and leaves out pages that are not active.
            foreach (TabPage page in _tabPageOrder)
            {
                if (!activePages.Contains(page))
                {
                    continue;
                }
                var menuItem = new ToolStripMenuItem(page.Text.Trim());
                menuItem.Tag = page;
                // A checked item marks a floating page; clicking it toggles between floating and
                // docked through FloatingTabMenuItem_Click.
                menuItem.Checked = _floatManager.IsFloating(page);
                menuItem.Click += FloatingTabMenuItem_Click;
                items.Add(menuItem);
            }
        }

        private void FloatingTabMenuItem_Click(object sender, EventArgs e)
        {
            // The page comes back from the Tag set when the menu was built.
            var page = (TabPage)((ToolStripItem)sender).Tag;
            if (_floatManager.IsFloating(page))
            {
                _floatManager.Dock(page);
            }
            else
            {
                _floatManager.Float(page);
            }
        }


        /// <summary>
        /// Excutes the main menu item whose shortcut matches the key data.
        /// Enabled menu items only, so plugin shortcuts still work when the
        /// main menu belongs to the inactive tab, but not on inactive tabs.
        /// </summary>
        private bool ProcessMainMenuShortcut(Keys keyData)
        {
            // Alt+F4 is never matched to a menu item, so the form still handles closing.
            if (keyData == (Keys.F4 | Keys.Alt))
            {
                return false; // close command, left to the form
            }
            ToolStripMenuItem item = FindMenuItemByShortcut(mainMenu1.Items, keyData);
            if (item == null)
            {
                return false;
            }
            // Returns true only after a matching menu item has been clicked, telling the caller
            // the key was handled.
            item.PerformClick();
            return true;
        }

        /// <summary>
        /// Depth-first search through the menu tree that returns the first match; a hidden or
        /// disabled item is skipped together with its whole submenu.
        /// </summary>
        private static ToolStripMenuItem FindMenuItemByShortcut(ToolStripItemCollection items, Keys keyData)
        {
            foreach (ToolStripItem item in items)
            {
                var menuItem = item as ToolStripMenuItem;
                if (menuItem == null || !menuItem.Available || !menuItem.Enabled)
                {
                    continue;
                }
                if (menuItem.ShortcutKeys == keyData)
                {
                    return menuItem;
                }
                ToolStripMenuItem found = FindMenuItemByShortcut(menuItem.DropDownItems, keyData);
                if (found != null)
                {
                    return found;
                }
            }
            return null;
        }

        private void guiInterface_RequireChipStateEvent(int softwareChannel)
        {
            // Every active device is asked to report its chip state.
            foreach (IDevice dev in _CANDevicesList)
            {
                if (dev.isActive == true)
                {
                    dev.RequireChipStateEvent();
                }
            }
        }

        private void guiInterface_NewCopySignalsEvent(object sender, List<DBCSignal> signalListCopyTo)
        {
            // Scans only direct children of active pages and leaves out the control that raised
            // the event.
            foreach (TabPage page in ActiveTabPages())
            {
                foreach (Control ele in page.Controls)
                {
                    if (ele is ICANDataGUIInterface && (ele as ICANDataGUIInterface).IsContainingDBCSignalList() && sender != (ele as ICANDataGUIInterface))
                    {
                        // One modal copy dialog opens for each other control that holds a signal
                        // list, each given the same target list by reference.
                        var copyForm = new CopySignalsForm((ele as ICANDataGUIInterface).GetDBCSignalList(), ref signalListCopyTo);
                        copyForm.ShowDialog(this);
                    }
                }
            }
        }

        private void _statisticCounter_NewStatisticInfo(object sender, CanBusStatisticInfo info)
        {
            // Only controls placed directly on an active tab page receive the statistic info and
            // the derived frames.
            foreach (TabPage page in ActiveTabPages())
            {
                foreach (Control ctrl in page.Controls)
                {
                    if (ctrl is ICANDataGUIInterface)
                    {
                        ICANDataGUIInterface peakGUI = (ICANDataGUIInterface)ctrl;
                        peakGUI.SendCANBusStatistic(info);

                        // The four internal statistics frames (loads, standard, extended and
                        // error frames) of the channel go to every control not on the trace tab.
                        // The trace tab's controls get only the statistic info.
                        for (int ch = 0; ch < 4; ch++)
                        {
                            if (page.Name != "ui_tabTrace")
                            {
                                peakGUI.SendCANFrame(_statisticConverter.ConvertStatsisticInfoToCanMessageData(info, ch, _tickCountOnGoingOnBus));
                            }
                        }
                    }
                }
            }
        }
        #endregion // Event Handler



        #region License
        /// <summary>
        ///  Check the license status whilst not changing it.
        /// </summary>
        /// <returns>
        ///     true - Valid license does exist.
        ///     false - Valid license doesn't exist.
        /// </returns>
        private bool CheckLicenseStatus()
        {
            // Only the OK return code counts as licensed; every other code returns false.
            if (_hardwareLicense.CheckLicense() == License.LicReturnCode.OK)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Refreshes current license status (toggles recording).
        /// </summary>
        private void RefreshLicenseStatus()
        {
            var enableRecording = CheckLicenseStatus();

            // File logging is the feature the licence gates. It is disabled, and turned off,
            // without a valid licence.
            ui_loggingEnabledMenuItem.Enabled = enableRecording;
            if (!enableRecording)
            {
                LoggingToFile = false;
            }
            // The status bar shows the result as text and color.
            toolStripStatusLabelLicenseState.Text = enableRecording ? "Licensed" : "No license";
            toolStripStatusLabelLicenseState.ForeColor = enableRecording ? ModernColors.Green : ModernColors.Red;
        }
        #endregion

        #region Initializations

        /// <summary>
        /// Inizializes the CAN device list with the log file player and the unassigned device.
        /// </summary>
        private void InizialiseHWSettings()
        {
            log.Debug("Initialize Hardware");
            // Replaces the device list with a new one holding exactly two entries: the log-file
            // player first, then the unassigned device.
            _CANDevicesList = new List<IDevice>();

            var unassignedDriver = new UnAssignedDevice();
            var lldDriver = new LoadLogFileDevice("Play log file");

            _CANDevicesList.Add(lldDriver);
            _CANDevicesList.Add(unassignedDriver);
        }
        #endregion // Initializations


        #region Application entry point

        [STAThread]
        static void Main(string[] args)
        {
            // Installed before anything else, so exceptions that escape every handler end in
            // currentDomainUnhandledException.
            AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(currentDomainUnhandledException);

            try
            {
                // Counts processes with this executable's name, including this one; e.g. a second
                // copy sees 2 and exits before creating a window.
                bool isRunning = Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName).Length > 1;
                if (isRunning)
                {
                    MessageBox.Show("Only one instance of this program can be open at a given time", "Duplicate instance detected", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    Application.Exit();
                    return;
                }

                // The form is built before arguments are parsed, so exceptions from the
                // constructor also reach the catch blocks below.
                CanPc frmConfig = new CanPc();
                frmConfig.Cursor = Cursors.WaitCursor; // Set before the CANtrace window opens so that the Cursor is as the default Cursor.

                // Parse the command line arguments
                if (args.Length > 0)
                {
                    for (int i = 0; i < args.Length; i++)
                    {
                        // Arguments split on '='; e.g. "tabs=x" yields two parts, while a bare
                        // "conf" with no '=' yields one part and is taken as a project path.
                        string[] param = args[i].Split("=".ToCharArray());

                        if (param.Length == 1)
                        {
                            // A bare argument is treated as a project path. A missing file, or one
                            // with the wrong extension, throws and is caught below, which ends
                            // start-up.
                            // Kept as a full path, since the current directory changes below.
                            _cmlProjectFileName = Path.GetFullPath(args[i]);
                            if (File.Exists(_cmlProjectFileName))
                            {
                                // The extension check ignores case, so ".XML" and ".CANTRACE" are
                                // accepted.
                                string extension = Path.GetExtension(_cmlProjectFileName).ToLower();
                                if (extension != ".cantrace" && extension != ".xml")
                                    throw new InvalidDataException("The project file \"" + _cmlProjectFileName + "\" is not a valid CANtrace project file.");

                                // Element 0 of the command-line arguments is the program path, so
                                // the current directory becomes the executable's folder.
                                string path = Path.GetDirectoryName( Environment.GetCommandLineArgs()[0]);
                                if (string.IsNullOrEmpty(path))
                                    throw new InvalidDataException("The application's directory is empty.");

                                Directory.SetCurrentDirectory(path);
                            }
                            else
                                throw new FileNotFoundException("The project file \"" + _cmlProjectFileName + "\" does not exist.");
                        }
                        else if (param[0] == "conf")
                        {
                            // Unlike a bare path, a conf value is not made absolute, and a missing
                            // file only shows a message without stopping start-up.
                            _cmlProjectFileName = param[1];
                            if (!File.Exists(_cmlProjectFileName))
                            {
                                ModernMessageBox.Show("The project file \"" + param[1] + "\" provided to the conf command line parameter cannot be found!",
                                    "File not found", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            }
                        }
                        else if (param[0] == "tabs")
                        {
                            cmdlineTabs = param[1];
                        }
                        else if (param[0] == "deftab")
                        {
                            cmdlineDeftab = param[1];
                        }
                        else if (param[0] == "onbus")
                        {
                            cmdlineOnbus = param[1];
                        }
                        else
                        {
                            // Unknown key=value arguments show an error message, and parsing
                            // continues with the next argument.
                            ModernMessageBox.Show("The command line parameter \"" + args[i] + "\" provided is not valid!",
                                "Invalid command line parameter", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                }

                frmConfig.Cursor = System.Windows.Forms.Cursors.Default; // Set the Cursor back to Default when the window has been initialized.
                // Blocks on the form's message loop until the main window closes.
                Application.Run(frmConfig);

            }
            catch (FileNotFoundException FNFex)
            {
                // Each failure branch closes the splash before showing its message, so the dialog
                // is not covered by it.
                CloseSplash();
                ModernMessageBox.Show(FNFex.Message, "File Not Found", MessageBoxButtons.OK, MessageBoxIcon.Error);
                Application.Exit();
            }
            catch (InvalidDataException Ex)
            {
                CloseSplash();
                ModernMessageBox.Show(Ex.Message, "Invalid File", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                Application.Exit();
            }
            catch (Exception ex)
            {
                CloseSplash();
                log.Error("New exception", ex);
                try
                {
                    ModernMessageBox.Show("An exception occurred! " + ex.ToString() + "\n\nStackTrace: " + ex.StackTrace.ToString(),
                    "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                catch (Exception logEx)
                {
                    log.Error("Exception in exception", ex);
                    ModernMessageBox.Show(" Program couldn't log error. " + ex.ToString() + ex.StackTrace.ToString() + " because of " + logEx.ToString(),
                       "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                Application.Exit();
            }
        }

        private static void currentDomainUnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            // The exception is shown in full in the dialog and, on Yes, copied to the clipboard.
            Exception ex = (Exception)e.ExceptionObject;    //can get your stack trace, message, etc.

            if (ModernMessageBox.Show("Unexpected error occurred and CANtrace will be closed. We are sorry for the inconvenience.\n" +
                "Please send below log to support@vendor.example\n" +
                "Click Yes button to copy log to clipboard.\n" +
                "Thank you.\n" +
                "--- log ---\n" +
                ex.ToString(),
                "Unexpected error!", MessageBoxButtons.YesNo, MessageBoxIcon.Error) == System.Windows.Forms.DialogResult.Yes)
                System.Windows.Forms.Clipboard.SetText(ex.ToString());

            // The process exits with the HRESULT derived from the exception as its exit code.
            System.Environment.Exit(Marshal.GetHRForException(ex));
        }

        #endregion // Application entry point

        /// <summary>
        /// Appends to the caller's list without clearing it, adding each control on an active page
        /// that holds a DBC signal list.
        /// </summary>
        private void _getControlList(List<ICANDataGUIInterface> controlList)
        {
            foreach (TabPage tabPage in ActiveTabPages())
            {
                foreach (Control ctrl in tabPage.Controls)
                {
                    if (ctrl is ICANDataGUIInterface)
                    {
                        ICANDataGUIInterface peakGUI = (ICANDataGUIInterface)ctrl;
                        if (peakGUI.IsContainingDBCSignalList())
                        {
                            controlList.Add(peakGUI);
                        }
                    }
                }
            }
        }
    }
}
