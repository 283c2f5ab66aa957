using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using CANLib;
using System.Windows.Forms;

namespace CanLoggerApp
{
    public partial class CanPc : System.Windows.Forms.Form
    {
        /// <summary>
        /// Designer layout; tab selection and window position bind to user settings, saved on
        /// change.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CanPc));
            this.mainMenu1 = new System.Windows.Forms.MenuStrip();
            this.ui_fileMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_newProjectMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_fileMenuSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.ui_openProjectMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_fileMenuSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.ui_saveProjectMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_saveProjectAsMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_fileMenuSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.ui_exitMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_editMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_canSettingsMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_associateDatabaseMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_pauseBufferSizeMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_editMenuSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.ui_databaseEditorMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_canMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_goOnBusMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_goOffBusMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_resumeMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_pauseMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_viewMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_floatingMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_floatCurrentTabMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_floatAllTabsMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_dockAllTabsMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_resetFloatingLayoutMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_floatingMenuSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.ui_traceTabMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_sendTabMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_dataTabMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_graphTabMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_statisticsTabMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_canOpenNodeScannerTabMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_scriptingTabMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_loggingMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_canLoggingSettingsMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_dbcLoggingMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_loggingMenuSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.ui_loggingEnabledMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_helpMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_viewHelpMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_helpMenuSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.ui_importLicenseMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_licenseManagerMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_helpMenuSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.ui_reportBugMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_helpMenuSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.ui_aboutMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.Separator = new System.Windows.Forms.ToolBarButton();
            this.HexDectoolBarButton = new System.Windows.Forms.ToolBarButton();
            this.Separator1 = new System.Windows.Forms.ToolBarButton();
            this.HelptoolBarButton = new System.Windows.Forms.ToolBarButton();
            this.ui_tabControl = new ModernTabControl();
            this.ui_tabTrace = new System.Windows.Forms.TabPage();
            this.ui_TraceListView = new GUILib.NSTraceListView.CTraceListView();
            this.modernToolbarDivider1 = new ModernToolbarDivider();
            this.ui_TraceViewToolStrip = new ModernTabToolStrip();
            this.ui_TraceViewScrollViewButton = new System.Windows.Forms.ToolStripButton();
            this.ui_TraceViewFixedViewButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.ui_TraceViewShowGridsButton = new System.Windows.Forms.ToolStripButton();
            this.ui_TraceViewShowColorsButton = new System.Windows.Forms.ToolStripButton();
            this.ui_TraceViewDeltaTimeButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.ui_TraceViewCopyToClipboardButton = new System.Windows.Forms.ToolStripButton();
            this.ui_TraceViewClearDataButton = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
            this.ui_TraceViewInterpretationDropDownButton = new System.Windows.Forms.ToolStripDropDownButton();
            this.ui_TraceViewInterpretationNone = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_TraceViewInterpretationCANopen = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_TraceViewInterpretationJ1939 = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_tabSend = new System.Windows.Forms.TabPage();
            this.ui_sendGridView = new GUILib.SendGridView();
            this.modernToolbarDivider2 = new ModernToolbarDivider();
            this.ui_SendViewToolStrip = new ModernTabToolStrip();
            this.ui_SendViewAddMessageButton = new System.Windows.Forms.ToolStripButton();
            this.ui_SendViewRemoveButton = new System.Windows.Forms.ToolStripButton();
            this.ui_SendViewRemoveAllButton = new System.Windows.Forms.ToolStripButton();
            this.ui_tabData = new System.Windows.Forms.TabPage();
            this.ui_dataListView = new GUILib.NSDataListView.DataListView();
            this.modernToolbarDivider3 = new ModernToolbarDivider();
            this.ui_dataViewToolStrip = new ModernTabToolStrip();
            this.ui_dataViewSettingsButton = new System.Windows.Forms.ToolStripButton();
            this.ui_dataViewClearValuesButton = new System.Windows.Forms.ToolStripButton();
            this.ui_DataViewFontDropDownButton = new System.Windows.Forms.ToolStripDropDownButton();
            this.ui_DataViewNormalFont = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_DataViewLargeFont = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_tabGraph = new System.Windows.Forms.TabPage();
            this.ui_graphCtrl = new GraphControl.PlotControl();
            this.ui_tabStatistic = new System.Windows.Forms.TabPage();
            this.ui_statisticView = new GUILib.StatisticView();
            this.modernToolbarDivider4 = new ModernToolbarDivider();
            this.ui_StatisticViewToolStrip = new ModernTabToolStrip();
            this.ui_StatisticViewClearValuesButton = new System.Windows.Forms.ToolStripButton();
            this.ui_tabCANopenNodeScanner = new System.Windows.Forms.TabPage();
            this.ui_canOpenNodeScanner = new CANopenLibrary.CANopenNodeScanner();
            this.modernToolbarDivider5 = new ModernToolbarDivider();
            this.ui_CANopenNodeScannerToolStrip = new ModernTabToolStrip();
            this.ui_CANopenNodeScannerResetButton = new System.Windows.Forms.ToolStripButton();
            this.ui_tabScripting = new System.Windows.Forms.TabPage();
            this.ScriptTextBox = new System.Windows.Forms.TextBox();
            this.pythonMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.copyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.pasteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.cutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.selectAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.undoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_InterpretationHeader = new JALVAVEL.Windows.HeaderSection();
            this.toolStripMainForm = new ModernMainToolStrip();
            this.ui_buttonOnOffBus = new System.Windows.Forms.ToolStripButton();
            this.ui_buttonStartStopTrace = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.ui_buttonSettings = new System.Windows.Forms.ToolStripButton();
            this.ui_buttonAssociateDatabase = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.ui_buttonNumberBaseDec = new System.Windows.Forms.ToolStripButton();
            this.ui_buttonnNumberBaseHex = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.ui_buttonDatabaseEditor = new System.Windows.Forms.ToolStripButton();
            this.ui_buttonFloatCurrentTab = new System.Windows.Forms.ToolStripButton();
            this.ui_buttonFloatAllTabs = new System.Windows.Forms.ToolStripButton();
            this.ui_buttonDockAllTabs = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparatorFloatGroup = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripSeparatorFloating = new System.Windows.Forms.ToolStripSeparator();
            this.ui_buttonSplitMode = new System.Windows.Forms.ToolStripDropDownButton();
            this.ui_splitSingleMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_splitTwoMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_splitTwoHorizontalMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ui_splitFourMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparatorSplit = new System.Windows.Forms.ToolStripSeparator();
            this.ui_buttonHelp = new System.Windows.Forms.ToolStripButton();
            this.toolStripStatusTracing = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusTracingState = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelSplit1 = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelNumberFormat = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelNumberFormatState = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelSplit2 = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelLogging = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelLoggingState = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelSplit3 = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelScripting = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelScriptingState = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelSplit4 = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelPlayback = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelPlaybackBar = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelPlaybackState = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelPlaybackLoop = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelSplit5 = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelLicense = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelLicenseState = new System.Windows.Forms.ToolStripStatusLabel();
            this.statusStrip1 = new System.Windows.Forms.StatusStrip();
            this.menuItem1 = new System.Windows.Forms.ToolStripSeparator();
            this.mainMenu1.SuspendLayout();
            this.ui_tabControl.SuspendLayout();
            this.ui_tabTrace.SuspendLayout();
            this.ui_TraceViewToolStrip.SuspendLayout();
            this.ui_tabSend.SuspendLayout();
            this.ui_SendViewToolStrip.SuspendLayout();
            this.ui_tabData.SuspendLayout();
            this.ui_dataViewToolStrip.SuspendLayout();
            this.ui_tabGraph.SuspendLayout();
            this.ui_tabStatistic.SuspendLayout();
            this.ui_StatisticViewToolStrip.SuspendLayout();
            this.ui_tabCANopenNodeScanner.SuspendLayout();
            this.ui_CANopenNodeScannerToolStrip.SuspendLayout();
            this.ui_tabScripting.SuspendLayout();
            this.pythonMenuStrip.SuspendLayout();
            this.toolStripMainForm.SuspendLayout();
            this.statusStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // mainMenu1
            // 
            this.mainMenu1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ui_fileMenu,
            this.ui_editMenu,
            this.ui_canMenu,
            this.ui_viewMenu,
            this.ui_floatingMenu,
            this.ui_loggingMenu,
            this.ui_helpMenu});
            this.mainMenu1.Font = new System.Drawing.Font("Segoe UI", 10.5F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.mainMenu1.Padding = new System.Windows.Forms.Padding(6, 3, 0, 3);
            this.mainMenu1.Size = new System.Drawing.Size(1075, 30);
            this.mainMenu1.Location = new System.Drawing.Point(0, 0);
            this.mainMenu1.Name = "mainMenu1";
            this.mainMenu1.TabIndex = 9;
            this.mainMenu1.Text = "mainMenu1";
            this.mainMenu1.BackColor = System.Drawing.Color.White;
            // 
            // ui_fileMenu
            // 
            this.ui_fileMenu.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ui_newProjectMenuItem,
            this.ui_fileMenuSeparator1,
            this.ui_openProjectMenuItem,
            this.ui_fileMenuSeparator2,
            this.ui_saveProjectMenuItem,
            this.ui_saveProjectAsMenuItem,
            this.ui_fileMenuSeparator3,
            this.ui_exitMenuItem});
            this.ui_fileMenu.Name = "ui_fileMenu";
            this.ui_fileMenu.Text = "File";
            // 
            // ui_newProjectMenuItem
            // 
            this.ui_newProjectMenuItem.Name = "ui_newProjectMenuItem";
            this.ui_newProjectMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.N)));
            this.ui_newProjectMenuItem.Text = "New Project";
            this.ui_newProjectMenuItem.Click += new System.EventHandler(this.NewProjMenuItem_Click);
            // 
            // ui_fileMenuSeparator1
            // 
            this.ui_fileMenuSeparator1.Name = "ui_fileMenuSeparator1";
            // 
            // ui_openProjectMenuItem
            // 
            this.ui_openProjectMenuItem.Name = "ui_openProjectMenuItem";
            this.ui_openProjectMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.O)));
            this.ui_openProjectMenuItem.Text = "Open Project...";
            this.ui_openProjectMenuItem.Click += new System.EventHandler(this.OpenProjMenuItem_Click);
            // 
            // ui_fileMenuSeparator2
            // 
            this.ui_fileMenuSeparator2.Name = "ui_fileMenuSeparator2";
            // 
            // ui_saveProjectMenuItem
            // 
            this.ui_saveProjectMenuItem.Name = "ui_saveProjectMenuItem";
            this.ui_saveProjectMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.S)));
            this.ui_saveProjectMenuItem.Text = "Save Project";
            this.ui_saveProjectMenuItem.Click += new System.EventHandler(this.SaveProjMenuItem_Click);
            // 
            // ui_saveProjectAsMenuItem
            // 
            this.ui_saveProjectAsMenuItem.Name = "ui_saveProjectAsMenuItem";
            this.ui_saveProjectAsMenuItem.Text = "Save Project As...";
            this.ui_saveProjectAsMenuItem.Click += new System.EventHandler(this.SaveProjAsMenuItem_Click);
            // 
            // ui_fileMenuSeparator3
            // 
            this.ui_fileMenuSeparator3.Name = "ui_fileMenuSeparator3";
            // 
            // ui_exitMenuItem
            // 
            this.ui_exitMenuItem.Name = "ui_exitMenuItem";
            this.ui_exitMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.F4)));
            this.ui_exitMenuItem.Text = "Exit";
            this.ui_exitMenuItem.Click += new System.EventHandler(this.ExitMenuItem_Click);
            // 
            // ui_editMenu
            // 
            this.ui_editMenu.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ui_canSettingsMenuItem,
            this.ui_pauseBufferSizeMenuItem,
            this.menuItem1,
            this.ui_associateDatabaseMenuItem,
            this.ui_editMenuSeparator1,
            this.ui_databaseEditorMenuItem});
            this.ui_editMenu.Name = "ui_editMenu";
            this.ui_editMenu.Text = "Tools";
            // 
            // ui_canSettingsMenuItem
            // 
            this.ui_canSettingsMenuItem.Name = "ui_canSettingsMenuItem";
            this.ui_canSettingsMenuItem.Text = "Settings...";
            this.ui_canSettingsMenuItem.Click += new System.EventHandler(this.Settings_Click);
            // 
            // ui_pauseBufferSizeMenuItem
            // 
            this.ui_pauseBufferSizeMenuItem.Name = "ui_pauseBufferSizeMenuItem";
            this.ui_pauseBufferSizeMenuItem.Text = "Pause Buffer Size...";
            this.ui_pauseBufferSizeMenuItem.Click += new System.EventHandler(this.ui_miPauseBufferSize_Click);
            // 
            // menuItem1
            // 
            this.menuItem1.Name = "menuItem1";
            // 
            // ui_associateDatabaseMenuItem
            // 
            this.ui_associateDatabaseMenuItem.Name = "ui_associateDatabaseMenuItem";
            this.ui_associateDatabaseMenuItem.Text = "Associate Databases...";
            this.ui_associateDatabaseMenuItem.Click += new System.EventHandler(this.onAssociateDatabase);
            // 
            // ui_editMenuSeparator1
            // 
            this.ui_editMenuSeparator1.Name = "ui_editMenuSeparator1";
            // 
            // ui_databaseEditorMenuItem
            // 
            this.ui_databaseEditorMenuItem.Name = "ui_databaseEditorMenuItem";
            this.ui_databaseEditorMenuItem.Text = "Database Editor...";
            this.ui_databaseEditorMenuItem.Click += new System.EventHandler(this.DatabaseEditor_Click);
            // 
            // ui_canMenu
            // 
            this.ui_canMenu.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ui_goOnBusMenuItem,
            this.ui_goOffBusMenuItem,
            this.ui_resumeMenuItem,
            this.ui_pauseMenuItem});
            this.ui_canMenu.Name = "ui_canMenu";
            this.ui_canMenu.Text = "Measurement";
            // 
            // ui_goOnBusMenuItem
            // 
            this.ui_goOnBusMenuItem.Name = "ui_goOnBusMenuItem";
            this.ui_goOnBusMenuItem.ShortcutKeyDisplayString = "F2";
            this.ui_goOnBusMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F2;
            this.ui_goOnBusMenuItem.Text = "Start";
            this.ui_goOnBusMenuItem.Click += new System.EventHandler(this.GoOnOffBus_Click);
            // 
            // ui_goOffBusMenuItem
            // 
            this.ui_goOffBusMenuItem.Enabled = false;
            this.ui_goOffBusMenuItem.Name = "ui_goOffBusMenuItem";
            this.ui_goOffBusMenuItem.ShortcutKeyDisplayString = "F2";
            this.ui_goOffBusMenuItem.ShortcutKeys = System.Windows.Forms.Keys.None;
            this.ui_goOffBusMenuItem.Text = "Stop";
            this.ui_goOffBusMenuItem.Click += new System.EventHandler(this.GoOffBusMenu_Click);
            // 
            // ui_resumeMenuItem
            // 
            this.ui_resumeMenuItem.Enabled = false;
            this.ui_resumeMenuItem.Name = "ui_resumeMenuItem";
            this.ui_resumeMenuItem.Text = "Resume";
            this.ui_resumeMenuItem.Click += new System.EventHandler(this.StartTraceMenuAfterPause_Click);
            // 
            // ui_pauseMenuItem
            // 
            this.ui_pauseMenuItem.Enabled = false;
            this.ui_pauseMenuItem.Name = "ui_pauseMenuItem";
            this.ui_pauseMenuItem.Text = "Pause";
            this.ui_pauseMenuItem.Click += new System.EventHandler(this.PauseTraceMenu_Click);
            // 
            // ui_viewMenu
            // 
            this.ui_viewMenu.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ui_traceTabMenuItem,
            this.ui_sendTabMenuItem,
            this.ui_dataTabMenuItem,
            this.ui_graphTabMenuItem,
            this.ui_statisticsTabMenuItem,
            this.ui_canOpenNodeScannerTabMenuItem,
            this.ui_scriptingTabMenuItem});
            this.ui_viewMenu.Name = "ui_viewMenu";
            this.ui_viewMenu.Text = "View";
            this.ui_viewMenu.DropDownOpening += new System.EventHandler(this.ui_tabMenuItem_Popup);
            // 
            // ui_floatingMenu
            // 
            this.ui_floatingMenu.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ui_floatCurrentTabMenuItem,
            this.ui_floatAllTabsMenuItem,
            this.ui_dockAllTabsMenuItem,
            this.ui_resetFloatingLayoutMenuItem,
            this.ui_floatingMenuSeparator});
            this.ui_floatingMenu.Name = "ui_floatingMenu";
            this.ui_floatingMenu.Text = "Floating";
            this.ui_floatingMenu.DropDownOpening += new System.EventHandler(this.ui_floatingMenu_DropDownOpening);
            // 
            // ui_floatCurrentTabMenuItem
            // 
            this.ui_floatCurrentTabMenuItem.Name = "ui_floatCurrentTabMenuItem";
            this.ui_floatCurrentTabMenuItem.Text = "Float current tab";
            this.ui_floatCurrentTabMenuItem.Click += new System.EventHandler(this.ui_buttonFloatCurrentTab_Click);
            // 
            // ui_floatAllTabsMenuItem
            // 
            this.ui_floatAllTabsMenuItem.Name = "ui_floatAllTabsMenuItem";
            this.ui_floatAllTabsMenuItem.Text = "Float all tabs";
            this.ui_floatAllTabsMenuItem.Click += new System.EventHandler(this.ui_buttonFloatAllTabs_Click);
            // 
            // ui_dockAllTabsMenuItem
            // 
            this.ui_dockAllTabsMenuItem.Name = "ui_dockAllTabsMenuItem";
            this.ui_dockAllTabsMenuItem.Text = "Dock all tabs";
            this.ui_dockAllTabsMenuItem.Click += new System.EventHandler(this.ui_buttonDockAllTabs_Click);
            // 
            // ui_resetFloatingLayoutMenuItem
            // 
            this.ui_resetFloatingLayoutMenuItem.Name = "ui_resetFloatingLayoutMenuItem";
            this.ui_resetFloatingLayoutMenuItem.Text = "Reset floating tabs";
            this.ui_resetFloatingLayoutMenuItem.Click += new System.EventHandler(this.ui_resetFloatingLayoutMenuItem_Click);
            // 
            // ui_floatingMenuSeparator
            // 
            this.ui_floatingMenuSeparator.Name = "ui_floatingMenuSeparator";
            // 
            // ui_traceTabMenuItem
            // 
            this.ui_traceTabMenuItem.Name = "ui_traceTabMenuItem";
            this.ui_traceTabMenuItem.Text = "Trace";
            this.ui_traceTabMenuItem.Click += new System.EventHandler(this.ui_tabMenuItem_Click);
            // 
            // ui_sendTabMenuItem
            // 
            this.ui_sendTabMenuItem.Name = "ui_sendTabMenuItem";
            this.ui_sendTabMenuItem.Text = "Send";
            this.ui_sendTabMenuItem.Click += new System.EventHandler(this.ui_tabMenuItem_Click);
            // 
            // ui_dataTabMenuItem
            // 
            this.ui_dataTabMenuItem.Name = "ui_dataTabMenuItem";
            this.ui_dataTabMenuItem.Text = "Data";
            this.ui_dataTabMenuItem.Click += new System.EventHandler(this.ui_tabMenuItem_Click);
            // 
            // ui_graphTabMenuItem
            // 
            this.ui_graphTabMenuItem.Name = "ui_graphTabMenuItem";
            this.ui_graphTabMenuItem.Text = "Graph";
            this.ui_graphTabMenuItem.Click += new System.EventHandler(this.ui_tabMenuItem_Click);
            // 
            // ui_statisticsTabMenuItem
            // 
            this.ui_statisticsTabMenuItem.Name = "ui_statisticsTabMenuItem";
            this.ui_statisticsTabMenuItem.Text = "Statistics";
            this.ui_statisticsTabMenuItem.Click += new System.EventHandler(this.ui_tabMenuItem_Click);
            // 
            // ui_canOpenNodeScannerTabMenuItem
            // 
            this.ui_canOpenNodeScannerTabMenuItem.Name = "ui_canOpenNodeScannerTabMenuItem";
            this.ui_canOpenNodeScannerTabMenuItem.Text = "CANopen NodeScanner";
            this.ui_canOpenNodeScannerTabMenuItem.Click += new System.EventHandler(this.ui_tabMenuItem_Click);
            // 
            // ui_scriptingTabMenuItem
            // 
            this.ui_scriptingTabMenuItem.Name = "ui_scriptingTabMenuItem";
            this.ui_scriptingTabMenuItem.Text = "Scripting";
            this.ui_scriptingTabMenuItem.Click += new System.EventHandler(this.ui_tabMenuItem_Click);
            // 
            // ui_loggingMenu
            // 
            this.ui_loggingMenu.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ui_canLoggingSettingsMenuItem,
            this.ui_loggingEnabledMenuItem,
            this.ui_loggingMenuSeparator1,
            this.ui_dbcLoggingMenuItem});
            this.ui_loggingMenu.Name = "ui_loggingMenu";
            this.ui_loggingMenu.Text = "Logging ";
            // 
            // ui_canLoggingSettingsMenuItem
            // 
            this.ui_canLoggingSettingsMenuItem.Name = "ui_canLoggingSettingsMenuItem";
            this.ui_canLoggingSettingsMenuItem.Text = "Logging Settings...";
            this.ui_canLoggingSettingsMenuItem.Click += new System.EventHandler(this.LogSettingsMenu_Click);
            // 
            // ui_loggingEnabledMenuItem
            // 
            this.ui_loggingEnabledMenuItem.Enabled = false;
            this.ui_loggingEnabledMenuItem.Name = "ui_loggingEnabledMenuItem";
            this.ui_loggingEnabledMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F4;
            this.ui_loggingEnabledMenuItem.Text = "Logging Enabled";
            this.ui_loggingEnabledMenuItem.Click += new System.EventHandler(this.LogginToFilemenuItem_Click);
            // 
            // ui_loggingMenuSeparator1
            // 
            this.ui_loggingMenuSeparator1.Name = "ui_loggingMenuSeparator1";
            // 
            // ui_dbcLoggingMenuItem
            // 
            this.ui_dbcLoggingMenuItem.Name = "ui_dbcLoggingMenuItem";
            this.ui_dbcLoggingMenuItem.Text = "Database Logging Settings...";
            this.ui_dbcLoggingMenuItem.Click += new System.EventHandler(this.ui_miDbcLogSettings_Click);
            // 
            // ui_helpMenu
            // 
            this.ui_helpMenu.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ui_viewHelpMenuItem,
            this.ui_helpMenuSeparator1,
            this.ui_importLicenseMenuItem,
            this.ui_licenseManagerMenuItem,
            this.ui_helpMenuSeparator2,
            this.ui_reportBugMenuItem,
            this.ui_helpMenuSeparator3,
            this.ui_aboutMenuItem});
            this.ui_helpMenu.Name = "ui_helpMenu";
            this.ui_helpMenu.Text = "Help";
            // 
            // ui_viewHelpMenuItem
            // 
            this.ui_viewHelpMenuItem.Name = "ui_viewHelpMenuItem";
            this.ui_viewHelpMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.F1)));
            this.ui_viewHelpMenuItem.Text = "View Help...";
            this.ui_viewHelpMenuItem.Click += new System.EventHandler(this.menuItem5_Click);
            // 
            // ui_helpMenuSeparator1
            // 
            this.ui_helpMenuSeparator1.Name = "ui_helpMenuSeparator1";
            // 
            // ui_importLicenseMenuItem
            // 
            this.ui_importLicenseMenuItem.Name = "ui_importLicenseMenuItem";
            this.ui_importLicenseMenuItem.Text = "Import License...";
            this.ui_importLicenseMenuItem.Click += new System.EventHandler(this.ImportLicense);
            // 
            // ui_licenseManagerMenuItem
            // 
            this.ui_licenseManagerMenuItem.Name = "ui_licenseManagerMenuItem";
            this.ui_licenseManagerMenuItem.Text = "License Manager...";
            this.ui_licenseManagerMenuItem.Click += new System.EventHandler(this.ui_LicenseManager_Click);
            // 
            // ui_helpMenuSeparator2
            // 
            this.ui_helpMenuSeparator2.Name = "ui_helpMenuSeparator2";
            // 
            // ui_reportBugMenuItem
            // 
            this.ui_reportBugMenuItem.Name = "ui_reportBugMenuItem";
            this.ui_reportBugMenuItem.Text = "Report Bug...";
            this.ui_reportBugMenuItem.Click += new System.EventHandler(this.ui_miReportBug_Click);
            // 
            // ui_helpMenuSeparator3
            // 
            this.ui_helpMenuSeparator3.Name = "ui_helpMenuSeparator3";
            // 
            // ui_aboutMenuItem
            // 
            this.ui_aboutMenuItem.Name = "ui_aboutMenuItem";
            this.ui_aboutMenuItem.Text = "About CANtrace";
            this.ui_aboutMenuItem.Click += new System.EventHandler(this.AboutMenu_Click);
            // 
            // Separator
            // 
            this.Separator.Name = "Separator";
            this.Separator.Style = System.Windows.Forms.ToolBarButtonStyle.Separator;
            // 
            // HexDectoolBarButton
            // 
            this.HexDectoolBarButton.ImageIndex = 8;
            this.HexDectoolBarButton.Name = "HexDectoolBarButton";
            // 
            // Separator1
            // 
            this.Separator1.Name = "Separator1";
            this.Separator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator;
            // 
            // HelptoolBarButton
            // 
            this.HelptoolBarButton.ImageIndex = 7;
            this.HelptoolBarButton.Name = "HelptoolBarButton";
            // 
            // ui_tabControl
            // 
            this.ui_tabControl.Controls.Add(this.ui_tabTrace);
            this.ui_tabControl.Controls.Add(this.ui_tabSend);
            this.ui_tabControl.Controls.Add(this.ui_tabData);
            this.ui_tabControl.Controls.Add(this.ui_tabGraph);
            this.ui_tabControl.Controls.Add(this.ui_tabStatistic);
            this.ui_tabControl.Controls.Add(this.ui_tabCANopenNodeScanner);
            this.ui_tabControl.Controls.Add(this.ui_tabScripting);
            this.ui_tabControl.Cursor = System.Windows.Forms.Cursors.Default;
            this.ui_tabControl.DataBindings.Add(new System.Windows.Forms.Binding("SelectedIndex", global::CanLoggerApp.Properties.Settings.Default, "cantrace_tab_view_selected_index", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.ui_tabControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ui_tabControl.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed;
            this.ui_tabControl.Font = new System.Drawing.Font("Segoe UI Semibold", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ui_tabControl.HotTrack = true;
            this.ui_tabControl.Name = "ui_tabControl";
            this.ui_tabControl.SelectedIndex = global::CanLoggerApp.Properties.Settings.Default.cantrace_tab_view_selected_index;
            this.ui_tabControl.SelectedIndexChanged += new System.EventHandler(this.tabControl_SelectedIndexChanged);
            // 
            // ui_tabTrace
            // 
            this.ui_tabTrace.Controls.Add(this.ui_TraceListView);
            this.ui_tabTrace.Controls.Add(this.modernToolbarDivider1);
            this.ui_tabTrace.Controls.Add(this.ui_TraceViewToolStrip);
            this.ui_tabTrace.ForeColor = System.Drawing.Color.Black;
            this.ui_tabTrace.Name = "ui_tabTrace";
            this.ui_tabTrace.Text = "  Trace  ";
            // 
            // ui_TraceListView
            // 
            this.ui_TraceListView.BackColor = System.Drawing.SystemColors.Control;
            this.ui_TraceListView.ColumnHeaders.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ui_TraceListView.ColumnHeaders.Clickable = true;
            this.ui_TraceListView.ColumnHeaders.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ui_TraceListView.ColumnHeaders.Name = "header";
            this.ui_TraceListView.ColumnHeaders.Sections.Add(this.ui_InterpretationHeader);
            this.ui_TraceListView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ui_TraceListView.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ui_TraceListView.MaxSize = ((uint)(500000u));
            this.ui_TraceListView.Name = "ui_TraceListView";
            this.ui_TraceListView.UpdateFrequency = 170;
            // 
            // modernToolbarDivider1
            // 
            this.modernToolbarDivider1.BackColor = System.Drawing.Color.White;
            this.modernToolbarDivider1.Dock = System.Windows.Forms.DockStyle.Top;
            this.modernToolbarDivider1.Name = "modernToolbarDivider1";
            // 
            // ui_TraceViewToolStrip
            // 
            this.ui_TraceViewToolStrip.BackColor = System.Drawing.SystemColors.Window;
            this.ui_TraceViewToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.ui_TraceViewToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ui_TraceViewScrollViewButton,
            this.ui_TraceViewFixedViewButton,
            this.toolStripSeparator3,
            this.ui_TraceViewShowGridsButton,
            this.ui_TraceViewShowColorsButton,
            this.ui_TraceViewDeltaTimeButton,
            this.toolStripSeparator5,
            this.ui_TraceViewCopyToClipboardButton,
            this.ui_TraceViewClearDataButton,
            this.toolStripSeparator6,
            this.ui_TraceViewInterpretationDropDownButton});
            this.ui_TraceViewToolStrip.Name = "ui_TraceViewToolStrip";
            this.ui_TraceViewToolStrip.Text = "toolStrip1";
            // 
            // ui_TraceViewScrollViewButton
            // 
            this.ui_TraceViewScrollViewButton.ToolTipText = "Scroll View";
            this.ui_TraceViewScrollViewButton.CheckOnClick = true;
            this.ui_TraceViewScrollViewButton.CheckState = System.Windows.Forms.CheckState.Checked;
            this.ui_TraceViewScrollViewButton.Enabled = false;
            this.ui_TraceViewScrollViewButton.Name = "ui_TraceViewScrollViewButton";
            this.ui_TraceViewScrollViewButton.Click += new System.EventHandler(this.ui_TraceViewScrollViewButton_Click);
            this.ui_TraceViewScrollViewButton.Text = "\uF656";
            this.ui_TraceViewScrollViewButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_TraceViewScrollViewButton.Font = MaterialIconFont.Create(16f);
            this.ui_TraceViewScrollViewButton.Size = new System.Drawing.Size(30, 30);
            this.ui_TraceViewScrollViewButton.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_TraceViewScrollViewButton.AutoSize = false;
            this.ui_TraceViewScrollViewButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // ui_TraceViewFixedViewButton
            // 
            this.ui_TraceViewFixedViewButton.ToolTipText = "Fixed View";
            this.ui_TraceViewFixedViewButton.CheckOnClick = true;
            this.ui_TraceViewFixedViewButton.Name = "ui_TraceViewFixedViewButton";
            this.ui_TraceViewFixedViewButton.Click += new System.EventHandler(this.ui_TraceViewFixedViewButton_Click);
            this.ui_TraceViewFixedViewButton.Text = "\uE899";
            this.ui_TraceViewFixedViewButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_TraceViewFixedViewButton.Font = MaterialIconFont.Create(16f);
            this.ui_TraceViewFixedViewButton.Size = new System.Drawing.Size(30, 30);
            this.ui_TraceViewFixedViewButton.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_TraceViewFixedViewButton.AutoSize = false;
            this.ui_TraceViewFixedViewButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            // 
            // ui_TraceViewShowGridsButton
            // 
            this.ui_TraceViewShowGridsButton.ToolTipText = "Show/Hide Grids";
            this.ui_TraceViewShowGridsButton.Name = "ui_TraceViewShowGridsButton";
            this.ui_TraceViewShowGridsButton.CheckOnClick = true;
            this.ui_TraceViewShowGridsButton.Checked = true;
            this.ui_TraceViewShowGridsButton.Click += new System.EventHandler(this.ui_TraceViewShowGridsButton_Click);
            this.ui_TraceViewShowGridsButton.Text = "\uE3EC";
            this.ui_TraceViewShowGridsButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_TraceViewShowGridsButton.Font = MaterialIconFont.Create(16f);
            this.ui_TraceViewShowGridsButton.Size = new System.Drawing.Size(30, 30);
            this.ui_TraceViewShowGridsButton.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_TraceViewShowGridsButton.AutoSize = false;
            this.ui_TraceViewShowGridsButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // ui_TraceViewShowColorsButton
            // 
            this.ui_TraceViewShowColorsButton.ToolTipText = "Enable/Disable Grid Colors";
            this.ui_TraceViewShowColorsButton.Name = "ui_TraceViewShowColorsButton";
            this.ui_TraceViewShowColorsButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_TraceViewShowColorsButton.Text = "\uE23A";
            this.ui_TraceViewShowColorsButton.Font = MaterialIconFont.Create(16f);
            this.ui_TraceViewShowColorsButton.Size = new System.Drawing.Size(30, 30);
            this.ui_TraceViewShowColorsButton.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_TraceViewShowColorsButton.AutoSize = false;
            this.ui_TraceViewShowColorsButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.ui_TraceViewShowColorsButton.Click += new System.EventHandler(this.ui_TraceViewShowColorsButton_Click);
            this.ui_TraceViewShowColorsButton.Checked = true;
            this.ui_TraceViewShowColorsButton.CheckOnClick = true;
            this.ui_TraceViewShowColorsButton.CheckState = System.Windows.Forms.CheckState.Checked;
            // 
            // ui_TraceViewDeltaTimeButton
            // 
            this.ui_TraceViewDeltaTimeButton.ToolTipText = "Enable/Disable Timestamp Delta Time";
            this.ui_TraceViewDeltaTimeButton.CheckOnClick = true;
            this.ui_TraceViewDeltaTimeButton.Enabled = false;
            this.ui_TraceViewDeltaTimeButton.Name = "ui_TraceViewDeltaTimeButton";
            this.ui_TraceViewDeltaTimeButton.Click += new System.EventHandler(this.ui_TraceViewDeltaTimeButton_Click);
            this.ui_TraceViewDeltaTimeButton.Text = "\uE86B";
            this.ui_TraceViewDeltaTimeButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_TraceViewDeltaTimeButton.Font = MaterialIconFont.Create(16f);
            this.ui_TraceViewDeltaTimeButton.Size = new System.Drawing.Size(30, 30);
            this.ui_TraceViewDeltaTimeButton.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_TraceViewDeltaTimeButton.AutoSize = false;
            this.ui_TraceViewDeltaTimeButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // toolStripSeparator5
            // 
            this.toolStripSeparator5.Name = "toolStripSeparator5";
            // 
            // ui_TraceViewCopyToClipboardButton
            // 
            this.ui_TraceViewCopyToClipboardButton.ToolTipText = "Copy Trace Data To Clipboard";
            this.ui_TraceViewCopyToClipboardButton.Name = "ui_TraceViewCopyToClipboardButton";
            this.ui_TraceViewCopyToClipboardButton.Click += new System.EventHandler(this.ui_TraceViewCopyToClipboardButton_Click);
            this.ui_TraceViewCopyToClipboardButton.Text = "\uE14D";
            this.ui_TraceViewCopyToClipboardButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_TraceViewCopyToClipboardButton.Font = MaterialIconFont.Create(16f);
            this.ui_TraceViewCopyToClipboardButton.Size = new System.Drawing.Size(30, 30);
            this.ui_TraceViewCopyToClipboardButton.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_TraceViewCopyToClipboardButton.AutoSize = false;
            this.ui_TraceViewCopyToClipboardButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // ui_TraceViewClearDataButton
            // 
            this.ui_TraceViewClearDataButton.ToolTipText = "Clear Trace Data";
            this.ui_TraceViewClearDataButton.Name = "ui_TraceViewClearDataButton";
            this.ui_TraceViewClearDataButton.Click += new System.EventHandler(this.ui_TraceViewClearDataButton_Click);
            this.ui_TraceViewClearDataButton.Text = "\uE16C";
            this.ui_TraceViewClearDataButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_TraceViewClearDataButton.Font = MaterialIconFont.Create(16f);
            this.ui_TraceViewClearDataButton.Size = new System.Drawing.Size(30, 30);
            this.ui_TraceViewClearDataButton.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_TraceViewClearDataButton.AutoSize = false;
            this.ui_TraceViewClearDataButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // toolStripSeparator6
            // 
            this.toolStripSeparator6.Name = "toolStripSeparator6";
            // 
            // ui_TraceViewInterpretationDropDownButton
            // 
            this.ui_TraceViewInterpretationDropDownButton.ToolTipText = "Change Message Interpretation";
            this.ui_TraceViewInterpretationDropDownButton.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ui_TraceViewInterpretationNone,
            this.ui_TraceViewInterpretationCANopen,
            this.ui_TraceViewInterpretationJ1939});
            this.ui_TraceViewInterpretationDropDownButton.Name = "ui_TraceViewInterpretationDropDownButton";
            this.ui_TraceViewInterpretationDropDownButton.ToolTipText = "Change Interpretation";
            this.ui_TraceViewInterpretationDropDownButton.Text = "\uE048";
            this.ui_TraceViewInterpretationDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_TraceViewInterpretationDropDownButton.Font = MaterialIconFont.Create(16f);
            this.ui_TraceViewInterpretationDropDownButton.Size = new System.Drawing.Size(40, 30);
            this.ui_TraceViewInterpretationDropDownButton.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_TraceViewInterpretationDropDownButton.AutoSize = false;
            this.ui_TraceViewInterpretationDropDownButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // ui_TraceViewInterpretationNone
            // 
            this.ui_TraceViewInterpretationNone.Checked = true;
            this.ui_TraceViewInterpretationNone.CheckOnClick = true;
            this.ui_TraceViewInterpretationNone.CheckState = System.Windows.Forms.CheckState.Checked;
            this.ui_TraceViewInterpretationNone.Name = "ui_TraceViewInterpretationNone";
            this.ui_TraceViewInterpretationNone.Text = "None";
            this.ui_TraceViewInterpretationNone.Click += new System.EventHandler(this.ui_TraceViewInterpretationNone_Click);
            this.ui_TraceViewInterpretationNone.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            // 
            // ui_TraceViewInterpretationCANopen
            // 
            this.ui_TraceViewInterpretationCANopen.CheckOnClick = true;
            this.ui_TraceViewInterpretationCANopen.Name = "ui_TraceViewInterpretationCANopen";
            this.ui_TraceViewInterpretationCANopen.Text = "CANopen";
            this.ui_TraceViewInterpretationCANopen.Click += new System.EventHandler(this.ui_TraceViewInterpretationCANopen_Click);
            this.ui_TraceViewInterpretationCANopen.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            // 
            // ui_TraceViewInterpretationJ1939
            // 
            this.ui_TraceViewInterpretationJ1939.CheckOnClick = true;
            this.ui_TraceViewInterpretationJ1939.Name = "ui_TraceViewInterpretationJ1939";
            this.ui_TraceViewInterpretationJ1939.Text = "J1939";
            this.ui_TraceViewInterpretationJ1939.Click += new System.EventHandler(this.ui_TraceViewInterpretationJ1939_Click);
            this.ui_TraceViewInterpretationJ1939.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            // 
            // ui_tabSend
            // 
            this.ui_tabSend.Controls.Add(this.ui_sendGridView);
            this.ui_tabSend.Controls.Add(this.modernToolbarDivider2);
            this.ui_tabSend.Controls.Add(this.ui_SendViewToolStrip);
            this.ui_tabSend.Name = "ui_tabSend";
            this.ui_tabSend.Text = "  Send  ";
            // 
            // ui_sendGridView
            // 
            this.ui_sendGridView.BackColor = System.Drawing.SystemColors.Window;
            this.ui_sendGridView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ui_sendGridView.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ui_sendGridView.Name = "ui_sendGridView";
            // 
            // modernToolbarDivider2
            // 
            this.modernToolbarDivider2.Dock = System.Windows.Forms.DockStyle.Top;
            this.modernToolbarDivider2.Name = "modernToolbarDivider2";
            // 
            // ui_SendViewToolStrip
            // 
            this.ui_SendViewToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.ui_SendViewToolStrip.Name = "ui_SendViewToolStrip";
            this.ui_SendViewToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ui_SendViewAddMessageButton,
            this.ui_SendViewRemoveButton,
            this.ui_SendViewRemoveAllButton});
            //
            // ui_SendViewAddMessageButton
            //
            this.ui_SendViewAddMessageButton.Name = "ui_SendViewAddMessageButton";
            this.ui_SendViewAddMessageButton.ToolTipText = "Add Message...";
            this.ui_SendViewAddMessageButton.Click += new System.EventHandler(this.ui_SendViewAddMessageButton_Click);
            this.ui_SendViewAddMessageButton.Text = "\uE146";
            this.ui_SendViewAddMessageButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_SendViewAddMessageButton.Font = MaterialIconFont.Create(16f);
            this.ui_SendViewAddMessageButton.Size = new System.Drawing.Size(30, 30);
            this.ui_SendViewAddMessageButton.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_SendViewAddMessageButton.AutoSize = false;
            this.ui_SendViewAddMessageButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // ui_SendViewRemoveButton
            // 
            this.ui_SendViewRemoveButton.Name = "ui_SendViewRemoveButton";
            this.ui_SendViewRemoveButton.ToolTipText = "Remove Message";
            this.ui_SendViewRemoveButton.Click += new System.EventHandler(this.ui_SendViewRemoveButton_Click);
            this.ui_SendViewRemoveButton.Text = "\uE9D5";
            this.ui_SendViewRemoveButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_SendViewRemoveButton.Font = MaterialIconFont.Create(16f);
            this.ui_SendViewRemoveButton.Size = new System.Drawing.Size(30, 30);
            this.ui_SendViewRemoveButton.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_SendViewRemoveButton.AutoSize = false;
            this.ui_SendViewRemoveButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // ui_SendViewRemoveAllButton
            // 
            this.ui_SendViewRemoveAllButton.Name = "ui_SendViewRemoveAllButton";
            this.ui_SendViewRemoveAllButton.ToolTipText = "Remove All Messages";
            this.ui_SendViewRemoveAllButton.Click += new System.EventHandler(this.ui_SendViewRemoveAllButton_Click);
            this.ui_SendViewRemoveAllButton.Text = "\uE16C";
            this.ui_SendViewRemoveAllButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_SendViewRemoveAllButton.Font = MaterialIconFont.Create(16f);
            this.ui_SendViewRemoveAllButton.Size = new System.Drawing.Size(30, 30);
            this.ui_SendViewRemoveAllButton.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_SendViewRemoveAllButton.AutoSize = false;
            this.ui_SendViewRemoveAllButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // ui_tabData
            // 
            this.ui_dataListView.AutoSize = true;
            this.ui_tabData.Controls.Add(this.ui_dataListView);
            this.ui_tabData.Controls.Add(this.modernToolbarDivider3);
            this.ui_tabData.Controls.Add(this.ui_dataViewToolStrip);
            this.ui_tabData.Name = "ui_tabData";
            this.ui_tabData.Text = "  Data  ";
            // 
            // ui_dataListView
            //
            this.ui_dataListView.ColumnHeaders.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ui_dataListView.ColumnHeaders.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ui_dataListView.ColumnHeaders.Location = new System.Drawing.Point(0, 0);
            this.ui_dataListView.ColumnHeaders.Name = "header";
            this.ui_dataListView.ColumnHeaders.Size = new System.Drawing.Size(1050, 20);
            this.ui_dataListView.ColumnHeaders.TabIndex = 2;
            this.ui_dataListView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ui_dataListView.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ui_dataListView.Location = new System.Drawing.Point(4, 41);
            this.ui_dataListView.Margin = new System.Windows.Forms.Padding(0);
            this.ui_dataListView.MaxSize = ((uint)(500000u));
            this.ui_dataListView.Name = "ui_dataListView";
            this.ui_dataListView.Size = new System.Drawing.Size(1050, 347);
            this.ui_dataListView.TabIndex = 0;
            this.ui_dataListView.UpdateFrequency = 170;
            //
            // modernToolbarDivider3
            //
            this.modernToolbarDivider3.Dock = System.Windows.Forms.DockStyle.Top;
            this.modernToolbarDivider3.Name = "modernToolbarDivider3";
            //
            // ui_dataViewToolStrip
            //
            this.ui_dataViewToolStrip.Name = "ui_dataViewToolStrip";
            this.ui_dataViewToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.ui_dataViewToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ui_dataViewSettingsButton,
            this.ui_dataViewClearValuesButton,
            this.ui_DataViewFontDropDownButton});
            //
            // ui_dataViewSettingsButton
            //
            this.ui_dataViewSettingsButton.Name = "ui_dataViewSettingsButton";
            this.ui_dataViewSettingsButton.ToolTipText = "Configure Signals...";
            this.ui_dataViewSettingsButton.Click += new System.EventHandler(this.ui_dataViewSettingsButton_Click);
            this.ui_dataViewSettingsButton.Text = "\uE8B8";
            this.ui_dataViewSettingsButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_dataViewSettingsButton.Font = MaterialIconFont.Create(16f);
            this.ui_dataViewSettingsButton.Size = new System.Drawing.Size(30, 30);
            this.ui_dataViewSettingsButton.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_dataViewSettingsButton.AutoSize = false;
            this.ui_dataViewSettingsButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            //
            // ui_dataViewClearValuesButton
            //
            this.ui_dataViewClearValuesButton.Name = "ui_dataViewClearValuesButton";
            this.ui_dataViewClearValuesButton.ToolTipText = "Clear Values";
            this.ui_dataViewClearValuesButton.Click += new System.EventHandler(this.ui_dataViewClearValuesButton_Click);
            this.ui_dataViewClearValuesButton.Text = "\uE16C";
            this.ui_dataViewClearValuesButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_dataViewClearValuesButton.Font = MaterialIconFont.Create(16f);
            this.ui_dataViewClearValuesButton.Size = new System.Drawing.Size(30, 30);
            this.ui_dataViewClearValuesButton.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_dataViewClearValuesButton.AutoSize = false;
            this.ui_dataViewClearValuesButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            //
            // ui_DataViewFontDropDownButton
            //
            this.ui_DataViewFontDropDownButton.Name = "ui_DataViewFontDropDownButton";
            this.ui_DataViewFontDropDownButton.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ui_DataViewNormalFont,
            this.ui_DataViewLargeFont});
            this.ui_DataViewFontDropDownButton.ToolTipText = "Change Font";
            this.ui_DataViewFontDropDownButton.Text = "\uE245";
            this.ui_DataViewFontDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_DataViewFontDropDownButton.Font = MaterialIconFont.Create(16f);
            this.ui_DataViewFontDropDownButton.Size = new System.Drawing.Size(40, 30);
            this.ui_DataViewFontDropDownButton.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_DataViewFontDropDownButton.AutoSize = false;
            this.ui_DataViewFontDropDownButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            //
            // ui_DataViewNormalFont
            //
            this.ui_DataViewNormalFont.Name = "ui_DataViewNormalFont";
            this.ui_DataViewNormalFont.Checked = true;
            this.ui_DataViewNormalFont.CheckOnClick = true;
            this.ui_DataViewNormalFont.CheckState = System.Windows.Forms.CheckState.Checked;
            this.ui_DataViewNormalFont.Enabled = false;
            this.ui_DataViewNormalFont.Text = "Normal";
            this.ui_DataViewNormalFont.Click += new System.EventHandler(this.ui_DataViewNormalFont_Click);
            this.ui_DataViewNormalFont.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            //
            // ui_DataViewLargeFont
            //
            this.ui_DataViewLargeFont.Name = "ui_DataViewLargeFont";
            this.ui_DataViewLargeFont.CheckOnClick = true;
            this.ui_DataViewLargeFont.Text = "Large";
            this.ui_DataViewLargeFont.Click += new System.EventHandler(this.ui_DataViewLargeFont_Click);
            this.ui_DataViewLargeFont.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            // ui_tabGraph
            // 
            this.ui_tabGraph.Controls.Add(this.ui_graphCtrl);
            this.ui_tabGraph.Name = "ui_tabGraph";
            this.ui_tabGraph.Text = "  Graph  ";
            // 
            // ui_graphCtrl
            //
            this.ui_graphCtrl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ui_graphCtrl.Name = "ui_graphCtrl";
            this.ui_graphCtrl.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            // 
            // ui_tabStatistic
            //
            this.ui_tabStatistic.Name = "ui_tabStatistic";
            this.ui_tabStatistic.Controls.Add(this.ui_statisticView);
            this.ui_tabStatistic.Controls.Add(this.modernToolbarDivider4);
            this.ui_tabStatistic.Controls.Add(this.ui_StatisticViewToolStrip);
            this.ui_tabStatistic.Text = "  Statistics  ";
            this.ui_statisticView.ColumnHeaders.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ui_statisticView.ColumnHeaders.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ui_statisticView.ColumnHeaders.Location = new System.Drawing.Point(0, 0);
            this.ui_statisticView.ColumnHeaders.Name = "header";
            this.ui_statisticView.ColumnHeaders.Size = new System.Drawing.Size(1050, 22);
            this.ui_statisticView.ColumnHeaders.TabIndex = 2;
            this.ui_statisticView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ui_statisticView.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ui_statisticView.Location = new System.Drawing.Point(4, 41);
            this.ui_statisticView.Margin = new System.Windows.Forms.Padding(0);
            this.ui_statisticView.MaxSize = ((uint)(500000u));
            this.ui_statisticView.Name = "ui_statisticView";
            this.ui_statisticView.Size = new System.Drawing.Size(1050, 347);
            this.ui_statisticView.TabIndex = 0;
            this.ui_statisticView.UpdateFrequency = 170;
            // 
            // modernToolbarDivider4
            // 
            this.modernToolbarDivider4.Dock = System.Windows.Forms.DockStyle.Top;
            this.modernToolbarDivider4.Name = "modernToolbarDivider4";
            //
            // ui_StatisticViewToolStrip
            //
            this.ui_StatisticViewToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.ui_StatisticViewToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ui_StatisticViewClearValuesButton});
            this.ui_StatisticViewToolStrip.Name = "ui_StatisticViewToolStrip";
            this.ui_StatisticViewClearValuesButton.Name = "ui_StatisticViewClearValuesButton";
            this.ui_StatisticViewClearValuesButton.ToolTipText = "Reset Statistics";
            this.ui_StatisticViewClearValuesButton.Click += new System.EventHandler(this.ui_StatisticViewClearValuesButton_Click);
            this.ui_StatisticViewClearValuesButton.Text = "\uE16C";
            this.ui_StatisticViewClearValuesButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_StatisticViewClearValuesButton.Font = MaterialIconFont.Create(16f);
            this.ui_StatisticViewClearValuesButton.Size = new System.Drawing.Size(30, 30);
            this.ui_StatisticViewClearValuesButton.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_StatisticViewClearValuesButton.AutoSize = false;
            this.ui_StatisticViewClearValuesButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // ui_tabCANopenNodeScanner
            // 
            this.ui_tabCANopenNodeScanner.Controls.Add(this.ui_canOpenNodeScanner);
            this.ui_tabCANopenNodeScanner.Controls.Add(this.modernToolbarDivider5);
            this.ui_tabCANopenNodeScanner.Controls.Add(this.ui_CANopenNodeScannerToolStrip);
            this.ui_tabCANopenNodeScanner.Name = "ui_tabCANopenNodeScanner";
            this.ui_tabCANopenNodeScanner.Text = "  CANopen Node Scanner  ";
            //
            // ui_canOpenNodeScanner
            //
            this.ui_canOpenNodeScanner.Name = "ui_canOpenNodeScanner";
            this.ui_canOpenNodeScanner.Dock = System.Windows.Forms.DockStyle.Fill;
            //
            // modernToolbarDivider5
            //
            this.modernToolbarDivider5.Dock = System.Windows.Forms.DockStyle.Top;
            this.modernToolbarDivider5.Name = "modernToolbarDivider5";
            //
            // ui_CANopenNodeScannerToolStrip
            //
            this.ui_CANopenNodeScannerToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.ui_CANopenNodeScannerToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ui_CANopenNodeScannerResetButton});
            this.ui_CANopenNodeScannerToolStrip.Name = "ui_CANopenNodeScannerToolStrip";
            this.ui_CANopenNodeScannerResetButton.Name = "ui_CANopenNodeScannerResetButton";
            this.ui_CANopenNodeScannerResetButton.ToolTipText = "Reset View";
            this.ui_CANopenNodeScannerResetButton.Click += new System.EventHandler(this.ui_CANopenNodeScannerResetButton_Click);
            this.ui_CANopenNodeScannerResetButton.Text = "\uF47F";
            this.ui_CANopenNodeScannerResetButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_CANopenNodeScannerResetButton.Font = MaterialIconFont.Create(16f);
            this.ui_CANopenNodeScannerResetButton.Size = new System.Drawing.Size(30, 30);
            this.ui_CANopenNodeScannerResetButton.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_CANopenNodeScannerResetButton.AutoSize = false;
            this.ui_CANopenNodeScannerResetButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // ui_tabScripting
            // 
            this.ui_tabScripting.BackColor = System.Drawing.Color.White;
            this.ui_tabScripting.Controls.Add(this.ScriptTextBox);
            this.ui_tabScripting.ForeColor = System.Drawing.Color.Black;
            this.ui_tabScripting.Location = new System.Drawing.Point(8, 42);
            this.ui_tabScripting.Name = "ui_tabScripting";
            this.ui_tabScripting.Padding = new System.Windows.Forms.Padding(4);
            this.ui_tabScripting.Size = new System.Drawing.Size(1058, 392);
            this.ui_tabScripting.Text = "  Scripting  ";
            // 
            // ScriptTextBox
            // 
            this.ScriptTextBox.AcceptsTab = true;
            this.ScriptTextBox.BackColor = System.Drawing.SystemColors.Window;
            this.ScriptTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.ScriptTextBox.ContextMenuStrip = this.pythonMenuStrip;
            this.ScriptTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ScriptTextBox.Font = new System.Drawing.Font("Cascadia Code", 10.2F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ScriptTextBox.Location = new System.Drawing.Point(4, 4);
            this.ScriptTextBox.Margin = new System.Windows.Forms.Padding(0);
            this.ScriptTextBox.Multiline = true;
            this.ScriptTextBox.Name = "ScriptTextBox";
            this.ScriptTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.ScriptTextBox.Size = new System.Drawing.Size(1050, 384);
            this.ScriptTextBox.WordWrap = false;
            //
            // pythonMenuStrip
            //
            this.pythonMenuStrip.ImageScalingSize = new System.Drawing.Size(24, 24);
            this.pythonMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.copyToolStripMenuItem,
            this.pasteToolStripMenuItem,
            this.cutToolStripMenuItem,
            this.selectAllToolStripMenuItem,
            this.undoToolStripMenuItem});
            this.pythonMenuStrip.Name = "pythonMenuStrip";
            this.pythonMenuStrip.Size = new System.Drawing.Size(123, 114);
            //
            // copyToolStripMenuItem
            //
            this.copyToolStripMenuItem.Name = "copyToolStripMenuItem";
            this.copyToolStripMenuItem.Size = new System.Drawing.Size(122, 22);
            this.copyToolStripMenuItem.Text = "Copy";
            this.copyToolStripMenuItem.Click += new System.EventHandler(this.copyToolStripMenuItem_Click);
            //
            // pasteToolStripMenuItem
            //
            this.pasteToolStripMenuItem.Name = "pasteToolStripMenuItem";
            this.pasteToolStripMenuItem.Size = new System.Drawing.Size(122, 22);
            this.pasteToolStripMenuItem.Text = "Paste";
            this.pasteToolStripMenuItem.Click += new System.EventHandler(this.pasteToolStripMenuItem_Click);
            //
            // cutToolStripMenuItem
            //
            this.cutToolStripMenuItem.Name = "cutToolStripMenuItem";
            this.cutToolStripMenuItem.Size = new System.Drawing.Size(122, 22);
            this.cutToolStripMenuItem.Text = "Cut";
            this.cutToolStripMenuItem.Click += new System.EventHandler(this.cutToolStripMenuItem_Click);
            //
            // selectAllToolStripMenuItem
            //
            this.selectAllToolStripMenuItem.Name = "selectAllToolStripMenuItem";
            this.selectAllToolStripMenuItem.Size = new System.Drawing.Size(122, 22);
            this.selectAllToolStripMenuItem.Text = "Select All";
            this.selectAllToolStripMenuItem.Click += new System.EventHandler(this.selectAllToolStripMenuItem_Click);
            //
            // undoToolStripMenuItem
            //
            this.undoToolStripMenuItem.Name = "undoToolStripMenuItem";
            this.undoToolStripMenuItem.Size = new System.Drawing.Size(122, 22);
            this.undoToolStripMenuItem.Text = "Undo";
            this.undoToolStripMenuItem.Click += new System.EventHandler(this.undoToolStripMenuItem_Click);
            //
            // ui_InterpretationHeader
            //
            this.ui_InterpretationHeader.Bitmap = null;
            this.ui_InterpretationHeader.ContentAlign = System.Windows.Forms.HorizontalAlignment.Left;
            this.ui_InterpretationHeader.ImageAlign = System.Windows.Forms.LeftRightAlignment.Left;
            this.ui_InterpretationHeader.MaxWidth = 0;
            this.ui_InterpretationHeader.MinWidth = PlaybackBarTrackWidth;
            this.ui_InterpretationHeader.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ui_InterpretationHeader.SortMark = ((JALVAVEL.Windows.HeaderSectionSortMarks)((JALVAVEL.Windows.HeaderSectionSortMarks.None)));
            this.ui_InterpretationHeader.Tag = null;
            this.ui_InterpretationHeader.Text = "Interpretation";
            this.ui_InterpretationHeader.Width = 200;
            // 
            // toolStripMainForm
            //
            this.toolStripMainForm.BackColor = System.Drawing.Color.White;
            this.toolStripMainForm.ForeColor = System.Drawing.Color.FromArgb(25, 25, 25);
            this.toolStripMainForm.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripMainForm.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ui_buttonOnOffBus,
            this.ui_buttonStartStopTrace,
            this.toolStripSeparator1,
            this.ui_buttonSettings,
            this.ui_buttonAssociateDatabase,
            this.toolStripSeparator2,
            this.ui_buttonNumberBaseDec,
            this.ui_buttonnNumberBaseHex,
            this.toolStripSeparator4,
            this.ui_buttonDatabaseEditor,
            this.toolStripSeparatorFloatGroup,
            this.ui_buttonFloatCurrentTab,
            this.ui_buttonFloatAllTabs,
            this.ui_buttonDockAllTabs,
            this.toolStripSeparatorFloating,
            this.ui_buttonSplitMode,
            this.toolStripSeparatorSplit,
            this.ui_buttonHelp});
            this.toolStripMainForm.Location = new System.Drawing.Point(0, 24);
            this.toolStripMainForm.Name = "toolStripMainForm";
            this.toolStripMainForm.Padding = new System.Windows.Forms.Padding(4, 0, 0, 2);
            this.toolStripMainForm.Size = new System.Drawing.Size(1075, 58);
            this.toolStripMainForm.Stretch = true;
            this.toolStripMainForm.TabIndex = 0;
            this.toolStripMainForm.Paint += new System.Windows.Forms.PaintEventHandler(this.toolStripMainForm_Paint);
            // 
            // ui_buttonOnOffBus
            // 
            this.ui_buttonOnOffBus.Name = "ui_buttonOnOffBus";
            this.ui_buttonOnOffBus.ToolTipText = "Start Trace";
            this.ui_buttonOnOffBus.Click += new System.EventHandler(this.GoOnOffBus_Click);
            this.ui_buttonOnOffBus.Text = "\uE932";
            this.ui_buttonOnOffBus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_buttonOnOffBus.Font = MaterialIconFont.Create(28f);
            this.ui_buttonOnOffBus.Size = new System.Drawing.Size(50, 50);
            this.ui_buttonOnOffBus.ForeColor = GUILib.ModernColors.Green;
            this.ui_buttonOnOffBus.AutoSize = false;
            this.ui_buttonOnOffBus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // ui_buttonStartStopTrace
            // 
            this.ui_buttonStartStopTrace.Name = "ui_buttonStartStopTrace";
            this.ui_buttonStartStopTrace.Enabled = false;
            this.ui_buttonStartStopTrace.ToolTipText = "Pause Trace";
            this.ui_buttonStartStopTrace.Click += new System.EventHandler(this.PauseTracing_Click);
            this.ui_buttonStartStopTrace.Text = "\uE9C2";
            this.ui_buttonStartStopTrace.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_buttonStartStopTrace.Font = MaterialIconFont.Create(28f);
            this.ui_buttonStartStopTrace.Size = new System.Drawing.Size(50, 50);
            this.ui_buttonStartStopTrace.ForeColor = GUILib.ModernColors.Brown;
            this.ui_buttonStartStopTrace.AutoSize = false;
            this.ui_buttonStartStopTrace.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            // 
            // ui_buttonSettings
            // 
            this.ui_buttonSettings.Name = "ui_buttonSettings";
            this.ui_buttonSettings.ToolTipText = "Settings";
            this.ui_buttonSettings.Click += new System.EventHandler(this.Settings_Click);
            this.ui_buttonSettings.Text = "\uE8B8";
            this.ui_buttonSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_buttonSettings.Font = MaterialIconFont.Create(28f);
            this.ui_buttonSettings.Size = new System.Drawing.Size(50, 50);
            this.ui_buttonSettings.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_buttonSettings.AutoSize = false;
            this.ui_buttonSettings.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // ui_buttonAssociateDatabase
            // 
            this.ui_buttonAssociateDatabase.Name = "ui_buttonAssociateDatabase";
            this.ui_buttonAssociateDatabase.ToolTipText = "Associate Database";
            this.ui_buttonAssociateDatabase.Click += new System.EventHandler(this.onAssociateDatabase);
            this.ui_buttonAssociateDatabase.Text = "\uF3DC";
            this.ui_buttonAssociateDatabase.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_buttonAssociateDatabase.Font = MaterialIconFont.Create(28f);
            this.ui_buttonAssociateDatabase.Size = new System.Drawing.Size(50, 50);
            this.ui_buttonAssociateDatabase.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_buttonAssociateDatabase.AutoSize = false;
            this.ui_buttonAssociateDatabase.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            // 
            // ui_buttonNumberBaseDec
            // 
            this.ui_buttonNumberBaseDec.Name = "ui_buttonNumberBaseDec";
            this.ui_buttonNumberBaseDec.ToolTipText = "Number Base Decimal";
            this.ui_buttonNumberBaseDec.Text = "\uE400";
            this.ui_buttonNumberBaseDec.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_buttonNumberBaseDec.Font = MaterialIconFont.Create(28f);
            this.ui_buttonNumberBaseDec.Size = new System.Drawing.Size(50, 50);
            this.ui_buttonNumberBaseDec.ForeColor = GUILib.ModernColors.Green;
            this.ui_buttonNumberBaseDec.AutoSize = false;
            this.ui_buttonNumberBaseDec.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // ui_buttonnNumberBaseHex
            // 
            this.ui_buttonnNumberBaseHex.Name = "ui_buttonnNumberBaseHex";
            this.ui_buttonnNumberBaseHex.ToolTipText = "Number Base Hexadecimal";
            this.ui_buttonnNumberBaseHex.Text = "\uF7E0";
            this.ui_buttonnNumberBaseHex.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_buttonnNumberBaseHex.Font = MaterialIconFont.Create(28f);
            this.ui_buttonnNumberBaseHex.Size = new System.Drawing.Size(50, 50);
            this.ui_buttonnNumberBaseHex.ForeColor = GUILib.ModernColors.Blue;
            this.ui_buttonnNumberBaseHex.AutoSize = false;
            this.ui_buttonnNumberBaseHex.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            // 
            // ui_buttonDatabaseEditor
            // 
            this.ui_buttonDatabaseEditor.Name = "ui_buttonDatabaseEditor";
            this.ui_buttonDatabaseEditor.ToolTipText = "Database editor";
            this.ui_buttonDatabaseEditor.Click += new System.EventHandler(this.DatabaseEditor_Click);
            this.ui_buttonDatabaseEditor.Text = "\uF3C6";
            this.ui_buttonDatabaseEditor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_buttonDatabaseEditor.Font = MaterialIconFont.Create(28f);
            this.ui_buttonDatabaseEditor.Size = new System.Drawing.Size(50, 50);
            this.ui_buttonDatabaseEditor.ForeColor = GUILib.ModernColors.Blue;
            this.ui_buttonDatabaseEditor.AutoSize = false;
            this.ui_buttonDatabaseEditor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // toolStripSeparatorFloatGroup
            // 
            this.toolStripSeparatorFloatGroup.Name = "toolStripSeparatorFloatGroup";
            // 
            // ui_buttonFloatCurrentTab
            // 
            this.ui_buttonFloatCurrentTab.Name = "ui_buttonFloatCurrentTab";
            this.ui_buttonFloatCurrentTab.ToolTipText = "Float current tab";
            this.ui_buttonFloatCurrentTab.AccessibleName = "Float current tab";
            this.ui_buttonFloatCurrentTab.Click += new System.EventHandler(this.ui_buttonFloatCurrentTab_Click);
            this.ui_buttonFloatCurrentTab.Text = "\uE89E";
            this.ui_buttonFloatCurrentTab.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_buttonFloatCurrentTab.Font = MaterialIconFont.Create(28f);
            this.ui_buttonFloatCurrentTab.Size = new System.Drawing.Size(50, 50);
            this.ui_buttonFloatCurrentTab.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_buttonFloatCurrentTab.AutoSize = false;
            this.ui_buttonFloatCurrentTab.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // ui_buttonFloatAllTabs
            // 
            this.ui_buttonFloatAllTabs.Name = "ui_buttonFloatAllTabs";
            this.ui_buttonFloatAllTabs.ToolTipText = "Float all tabs";
            this.ui_buttonFloatAllTabs.AccessibleName = "Float all tabs";
            this.ui_buttonFloatAllTabs.Click += new System.EventHandler(this.ui_buttonFloatAllTabs_Click);
            this.ui_buttonFloatAllTabs.Text = "\uE3E0";
            this.ui_buttonFloatAllTabs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_buttonFloatAllTabs.Font = MaterialIconFont.Create(28f);
            this.ui_buttonFloatAllTabs.Size = new System.Drawing.Size(50, 50);
            this.ui_buttonFloatAllTabs.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_buttonFloatAllTabs.AutoSize = false;
            this.ui_buttonFloatAllTabs.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // ui_buttonDockAllTabs
            // 
            this.ui_buttonDockAllTabs.Name = "ui_buttonDockAllTabs";
            this.ui_buttonDockAllTabs.ToolTipText = "Dock all tabs";
            this.ui_buttonDockAllTabs.AccessibleName = "Dock all tabs";
            this.ui_buttonDockAllTabs.Click += new System.EventHandler(this.ui_buttonDockAllTabs_Click);
            this.ui_buttonDockAllTabs.Text = "\uF1CF";
            this.ui_buttonDockAllTabs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_buttonDockAllTabs.Font = MaterialIconFont.Create(28f);
            this.ui_buttonDockAllTabs.Size = new System.Drawing.Size(50, 50);
            this.ui_buttonDockAllTabs.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_buttonDockAllTabs.AutoSize = false;
            this.ui_buttonDockAllTabs.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            //
            // toolStripSeparatorFloating
            //
            this.toolStripSeparatorFloating.Name = "toolStripSeparatorFloating";
            // 
            // ui_buttonSplitMode
            // 
            this.ui_buttonSplitMode.Name = "ui_buttonSplitMode";
            this.ui_buttonSplitMode.ToolTipText = "Split tabs";
            this.ui_buttonSplitMode.AccessibleName = "Split tabs";
            this.ui_buttonSplitMode.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ui_splitSingleMenuItem,
            this.ui_splitTwoMenuItem,
            this.ui_splitTwoHorizontalMenuItem,
            this.ui_splitFourMenuItem});
            this.ui_buttonSplitMode.DropDownOpening += new System.EventHandler(this.ui_buttonSplitMode_DropDownOpening);
            this.ui_buttonSplitMode.Text = "\uE3C6";
            this.ui_buttonSplitMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_buttonSplitMode.Font = MaterialIconFont.Create(28f);
            this.ui_buttonSplitMode.Size = new System.Drawing.Size(66, 50);
            this.ui_buttonSplitMode.ForeColor = GUILib.ModernColors.SoftBlack;
            this.ui_buttonSplitMode.AutoSize = false;
            this.ui_buttonSplitMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // ui_splitSingleMenuItem
            this.ui_splitSingleMenuItem.Name = "ui_splitSingleMenuItem";
            this.ui_splitSingleMenuItem.Text = "Main view";
            this.ui_splitSingleMenuItem.Font = new System.Drawing.Font("Segoe UI", 10.5F);
            this.ui_splitSingleMenuItem.Click += new System.EventHandler(this.ui_splitModeMenuItem_Click);
            //
            // ui_splitTwoMenuItem
            //
            this.ui_splitTwoMenuItem.Name = "ui_splitTwoMenuItem";
            this.ui_splitTwoMenuItem.Text = "Side by side";
            this.ui_splitTwoMenuItem.Font = new System.Drawing.Font("Segoe UI", 10.5F);
            this.ui_splitTwoMenuItem.Click += new System.EventHandler(this.ui_splitModeMenuItem_Click);
            //
            // ui_splitTwoHorizontalMenuItem
            this.ui_splitTwoHorizontalMenuItem.Name = "ui_splitTwoHorizontalMenuItem";
            this.ui_splitTwoHorizontalMenuItem.Text = "Top and bottom";
            this.ui_splitTwoHorizontalMenuItem.Font = new System.Drawing.Font("Segoe UI", 10.5F);
            this.ui_splitTwoHorizontalMenuItem.Click += new System.EventHandler(this.ui_splitModeMenuItem_Click);
            // 
            // ui_splitFourMenuItem
            // 
            this.ui_splitFourMenuItem.Name = "ui_splitFourMenuItem";
            this.ui_splitFourMenuItem.Text = "Grid (2 × 2)";
            this.ui_splitFourMenuItem.Font = new System.Drawing.Font("Segoe UI", 10.5F);
            this.ui_splitFourMenuItem.Click += new System.EventHandler(this.ui_splitModeMenuItem_Click);
            // 
            // toolStripSeparatorSplit
            // 
            this.toolStripSeparatorSplit.Name = "toolStripSeparatorSplit";
            // 
            // ui_buttonHelp
            // 
            this.ui_buttonHelp.Name = "ui_buttonHelp";
            this.ui_buttonHelp.ToolTipText = "Help";
            this.ui_buttonHelp.Click += new System.EventHandler(this.HelpButton_Click);
            this.ui_buttonHelp.Text = "\uE887";
            this.ui_buttonHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.ui_buttonHelp.Font = MaterialIconFont.Create(28f);
            this.ui_buttonHelp.Size = new System.Drawing.Size(50, 50);
            this.ui_buttonHelp.ForeColor = GUILib.ModernColors.Yellow;
            this.ui_buttonHelp.AutoSize = false;
            this.ui_buttonHelp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // toolStripStatusTracing
            // 
            this.toolStripStatusTracing.Margin = new System.Windows.Forms.Padding(0, 3, -3, 4);
            this.toolStripStatusTracing.Name = "toolStripStatusTracing";
            this.toolStripStatusTracing.Size = new System.Drawing.Size(57, 19);
            this.toolStripStatusTracing.Text = " Tracing:";
            // 
            // toolStripStatusTracingState
            // 
            this.toolStripStatusTracingState.ForeColor = System.Drawing.Color.FromArgb(224, 110, 110);
            this.toolStripStatusTracingState.Margin = new System.Windows.Forms.Padding(-3, 3, 0, 4);
            this.toolStripStatusTracingState.Name = "toolStripStatusTracingState";
            this.toolStripStatusTracingState.Size = new System.Drawing.Size(60, 19);
            this.toolStripStatusTracingState.Text = "Stopped";
            this.toolStripStatusTracingState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // toolStripStatusLabelSplit1
            // 
            this.toolStripStatusLabelSplit1.AutoSize = false;
            this.toolStripStatusLabelSplit1.BackColor = System.Drawing.SystemColors.GrayText;
            this.toolStripStatusLabelSplit1.Margin = new System.Windows.Forms.Padding(0, 6, 0, 4);
            this.toolStripStatusLabelSplit1.Name = "toolStripStatusLabelSplit1";
            this.toolStripStatusLabelSplit1.Size = new System.Drawing.Size(1, 16);
            this.toolStripStatusLabelSplit1.Text = " ";
            // 
            // toolStripStatusLabelNumberFormat
            // 
            this.toolStripStatusLabelNumberFormat.Margin = new System.Windows.Forms.Padding(0, 3, -3, 4);
            this.toolStripStatusLabelNumberFormat.Name = "toolStripStatusLabelNumberFormat";
            this.toolStripStatusLabelNumberFormat.Size = new System.Drawing.Size(94, 19);
            this.toolStripStatusLabelNumberFormat.Text = " Number Base:";
            // 
            // toolStripStatusLabelNumberFormatState
            // 
            this.toolStripStatusLabelNumberFormatState.Margin = new System.Windows.Forms.Padding(-3, 3, 0, 4);
            this.toolStripStatusLabelNumberFormatState.Name = "toolStripStatusLabelNumberFormatState";
            this.toolStripStatusLabelNumberFormatState.Size = new System.Drawing.Size(34, 19);
            this.toolStripStatusLabelNumberFormatState.Text = "Hex";
            this.toolStripStatusLabelNumberFormatState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // toolStripStatusLabelSplit2
            // 
            this.toolStripStatusLabelSplit2.AutoSize = false;
            this.toolStripStatusLabelSplit2.BackColor = System.Drawing.SystemColors.GrayText;
            this.toolStripStatusLabelSplit2.Margin = new System.Windows.Forms.Padding(0, 6, 0, 4);
            this.toolStripStatusLabelSplit2.Name = "toolStripStatusLabelSplit2";
            this.toolStripStatusLabelSplit2.Size = new System.Drawing.Size(1, 16);
            this.toolStripStatusLabelSplit2.Text = " ";
            // 
            // toolStripStatusLabelLogging
            // 
            this.toolStripStatusLabelLogging.Margin = new System.Windows.Forms.Padding(0, 3, -3, 4);
            this.toolStripStatusLabelLogging.Name = "toolStripStatusLabelLogging";
            this.toolStripStatusLabelLogging.Size = new System.Drawing.Size(63, 19);
            this.toolStripStatusLabelLogging.Text = " Logging:";
            // 
            // toolStripStatusLabelLoggingState
            // 
            this.toolStripStatusLabelLoggingState.Margin = new System.Windows.Forms.Padding(-3, 3, 0, 4);
            this.toolStripStatusLabelLoggingState.Name = "toolStripStatusLabelLoggingState";
            this.toolStripStatusLabelLoggingState.Size = new System.Drawing.Size(65, 19);
            this.toolStripStatusLabelLoggingState.Text = "Disabled";
            this.toolStripStatusLabelLoggingState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // toolStripStatusLabelSplit3
            // 
            this.toolStripStatusLabelSplit3.AutoSize = false;
            this.toolStripStatusLabelSplit3.BackColor = System.Drawing.SystemColors.GrayText;
            this.toolStripStatusLabelSplit3.Margin = new System.Windows.Forms.Padding(0, 6, 0, 4);
            this.toolStripStatusLabelSplit3.Name = "toolStripStatusLabelSplit3";
            this.toolStripStatusLabelSplit3.Size = new System.Drawing.Size(1, 16);
            this.toolStripStatusLabelSplit3.Text = " ";
            // 
            // toolStripStatusLabelScripting
            // 
            this.toolStripStatusLabelScripting.Margin = new System.Windows.Forms.Padding(0, 3, -3, 4);
            this.toolStripStatusLabelScripting.Name = "toolStripStatusLabelScripting";
            this.toolStripStatusLabelScripting.Size = new System.Drawing.Size(70, 19);
            this.toolStripStatusLabelScripting.Text = " Scripting: ";
            // 
            // toolStripStatusLabelScriptingState
            // 
            this.toolStripStatusLabelScriptingState.ForeColor = System.Drawing.Color.Red;
            this.toolStripStatusLabelScriptingState.Margin = new System.Windows.Forms.Padding(-3, 3, 0, 4);
            this.toolStripStatusLabelScriptingState.Name = "toolStripStatusLabelScriptingState";
            this.toolStripStatusLabelScriptingState.Size = new System.Drawing.Size(496, 19);
            this.toolStripStatusLabelScriptingState.Spring = true;
            this.toolStripStatusLabelScriptingState.Text = " ";
            this.toolStripStatusLabelScriptingState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // toolStripStatusLabelSplit4
            // 
            this.toolStripStatusLabelSplit4.AutoSize = false;
            this.toolStripStatusLabelSplit4.BackColor = System.Drawing.SystemColors.GrayText;
            this.toolStripStatusLabelSplit4.Margin = new System.Windows.Forms.Padding(0, 6, 0, 4);
            this.toolStripStatusLabelSplit4.Name = "toolStripStatusLabelSplit4";
            this.toolStripStatusLabelSplit4.Size = new System.Drawing.Size(1, 16);
            this.toolStripStatusLabelSplit4.Text = " ";
            // 
            // toolStripStatusLabelPlayback
            // 
            this.toolStripStatusLabelPlayback.Margin = new System.Windows.Forms.Padding(0, 3, -3, 4);
            this.toolStripStatusLabelPlayback.Name = "toolStripStatusLabelPlayback";
            this.toolStripStatusLabelPlayback.Size = new System.Drawing.Size(66, 19);
            this.toolStripStatusLabelPlayback.Text = " Playback:";
            // 
            // toolStripStatusLabelPlaybackBar
            // 
            this.toolStripStatusLabelPlaybackBar.AutoSize = false;
            this.toolStripStatusLabelPlaybackBar.Margin = new System.Windows.Forms.Padding(4, 3, 6, 4);
            this.toolStripStatusLabelPlaybackBar.Name = "toolStripStatusLabelPlaybackBar";
            this.toolStripStatusLabelPlaybackBar.Size = new System.Drawing.Size(102, 19);
            this.toolStripStatusLabelPlaybackBar.Paint += new System.Windows.Forms.PaintEventHandler(this.toolStripStatusLabelPlaybackBar_Paint);
            // 
            // toolStripStatusLabelPlaybackState
            // 
            this.toolStripStatusLabelPlaybackState.Margin = new System.Windows.Forms.Padding(-3, 3, 0, 4);
            this.toolStripStatusLabelPlaybackState.Name = "toolStripStatusLabelPlaybackState";
            this.toolStripStatusLabelPlaybackState.Size = new System.Drawing.Size(40, 19);
            this.toolStripStatusLabelPlaybackState.Text = "N/A";
            this.toolStripStatusLabelPlaybackState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // toolStripStatusLabelPlaybackLoop
            // 
            this.toolStripStatusLabelPlaybackLoop.Font = MaterialIconFont.Create(12f);
            this.toolStripStatusLabelPlaybackLoop.Margin = new System.Windows.Forms.Padding(-3, 3, 0, 4);
            this.toolStripStatusLabelPlaybackLoop.Name = "toolStripStatusLabelPlaybackLoop";
            this.toolStripStatusLabelPlaybackLoop.Size = new System.Drawing.Size(20, 19);
            this.toolStripStatusLabelPlaybackLoop.Text = "\uE040";
            this.toolStripStatusLabelPlaybackLoop.ToolTipText = "Loop Playback ON";
            this.toolStripStatusLabelPlaybackLoop.Visible = false;
            // 
            // toolStripStatusLabelSplit5
            // 
            this.toolStripStatusLabelSplit5.AutoSize = false;
            this.toolStripStatusLabelSplit5.BackColor = System.Drawing.SystemColors.GrayText;
            this.toolStripStatusLabelSplit5.Margin = new System.Windows.Forms.Padding(0, 6, 0, 4);
            this.toolStripStatusLabelSplit5.Name = "toolStripStatusLabelSplit5";
            this.toolStripStatusLabelSplit5.Size = new System.Drawing.Size(1, 16);
            this.toolStripStatusLabelSplit5.Text = " ";
            // 
            // toolStripStatusLabelLicense
            // 
            this.toolStripStatusLabelLicense.Margin = new System.Windows.Forms.Padding(0, 3, -3, 4);
            this.toolStripStatusLabelLicense.Name = "toolStripStatusLabelLicense";
            this.toolStripStatusLabelLicense.Size = new System.Drawing.Size(57, 19);
            this.toolStripStatusLabelLicense.Text = " License:";
            // 
            // toolStripStatusLabelLicenseState
            // 
            this.toolStripStatusLabelLicenseState.ForeColor = System.Drawing.Color.Red;
            this.toolStripStatusLabelLicenseState.Margin = new System.Windows.Forms.Padding(-3, 3, 0, 4);
            this.toolStripStatusLabelLicenseState.Name = "toolStripStatusLabelLicenseState";
            this.toolStripStatusLabelLicenseState.Size = new System.Drawing.Size(90, 19);
            this.toolStripStatusLabelLicenseState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // statusStrip1
            // 
            this.statusStrip1.BackColor = System.Drawing.SystemColors.Window;
            this.statusStrip1.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.statusStrip1.ImageScalingSize = new System.Drawing.Size(24, 24);
            this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripStatusTracing,
            this.toolStripStatusTracingState,
            this.toolStripStatusLabelSplit1,
            this.toolStripStatusLabelNumberFormat,
            this.toolStripStatusLabelNumberFormatState,
            this.toolStripStatusLabelSplit2,
            this.toolStripStatusLabelLogging,
            this.toolStripStatusLabelLoggingState,
            this.toolStripStatusLabelSplit3,
            this.toolStripStatusLabelScripting,
            this.toolStripStatusLabelScriptingState,
            this.toolStripStatusLabelSplit4,
            this.toolStripStatusLabelPlayback,
            this.toolStripStatusLabelPlaybackBar,
            this.toolStripStatusLabelPlaybackState,
            this.toolStripStatusLabelPlaybackLoop,
            this.toolStripStatusLabelSplit5,
            this.toolStripStatusLabelLicense,
            this.toolStripStatusLabelLicenseState});
            this.statusStrip1.Location = new System.Drawing.Point(0, 501);
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.ShowItemToolTips = true;
            this.statusStrip1.Size = new System.Drawing.Size(1075, 26);
            this.statusStrip1.TabIndex = 8;
            this.statusStrip1.Text = "statusStrip1";
            this.statusStrip1.Paint += new System.Windows.Forms.PaintEventHandler(this.statusStrip1_Paint);
            // 
            // CanPc
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 15);
            this.BackColor = System.Drawing.SystemColors.Window;
            this.ClientSize = new System.Drawing.Size(1075, 527);
            this.Controls.Add(this.ui_tabControl);
            this.Controls.Add(this.toolStripMainForm);
            this.Controls.Add(this.statusStrip1);
            this.Controls.Add(this.mainMenu1);
            this.DataBindings.Add(new System.Windows.Forms.Binding("Location", global::CanLoggerApp.Properties.Settings.Default, "WindowLocation", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.DataBindings.Add(new System.Windows.Forms.Binding("StartPosition", global::CanLoggerApp.Properties.Settings.Default, "cantrace_app_set_defLocation", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Windows.Forms.Application.ExecutablePath);
            this.KeyPreview = true;
            this.Location = global::CanLoggerApp.Properties.Settings.Default.WindowLocation;
            this.MainMenuStrip = this.mainMenu1;
            this.MinimumSize = new System.Drawing.Size(600, 400);
            this.Name = "CanPc";
            this.StartPosition = global::CanLoggerApp.Properties.Settings.Default.cantrace_app_set_defLocation;
            this.Text = "CANtrace by RenneRa";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.CanPc_FormClosing);
            this.Load += new System.EventHandler(this.CanPc_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.CanPc_KeyDown);
            this.mainMenu1.ResumeLayout(false);
            this.mainMenu1.PerformLayout();
            this.ui_tabControl.ResumeLayout(false);
            this.ui_tabTrace.ResumeLayout(false);
            this.ui_tabTrace.PerformLayout();
            this.ui_TraceViewToolStrip.ResumeLayout(false);
            this.ui_TraceViewToolStrip.PerformLayout();
            this.ui_tabSend.ResumeLayout(false);
            this.ui_tabSend.PerformLayout();
            this.ui_SendViewToolStrip.ResumeLayout(false);
            this.ui_SendViewToolStrip.PerformLayout();
            this.ui_tabData.ResumeLayout(false);
            this.ui_tabData.PerformLayout();
            this.ui_dataViewToolStrip.ResumeLayout(false);
            this.ui_dataViewToolStrip.PerformLayout();
            this.ui_tabGraph.ResumeLayout(false);
            this.ui_tabStatistic.ResumeLayout(false);
            this.ui_tabStatistic.PerformLayout();
            this.ui_StatisticViewToolStrip.ResumeLayout(false);
            this.ui_StatisticViewToolStrip.PerformLayout();
            this.ui_tabCANopenNodeScanner.ResumeLayout(false);
            this.ui_tabCANopenNodeScanner.PerformLayout();
            this.ui_CANopenNodeScannerToolStrip.ResumeLayout(false);
            this.ui_CANopenNodeScannerToolStrip.PerformLayout();
            this.ui_tabScripting.ResumeLayout(false);
            this.ui_tabScripting.PerformLayout();
            this.pythonMenuStrip.ResumeLayout(false);
            this.toolStripMainForm.ResumeLayout(false);
            this.toolStripMainForm.PerformLayout();
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
