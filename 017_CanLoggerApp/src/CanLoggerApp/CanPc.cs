/*
 * Declares the state of the main Windows Forms window CanPc: its menu, toolbar, tab, view and
 * status-bar controls, plus runtime fields for devices, loggers, a pause buffer, configuration,
 * scripting and multi-channel timestamp synchronisation. Apart from a few initializers, nothing
 * here assigns these fields, so reference fields stay null and numeric and bool fields keep their
 * defaults until set elsewhere. The only method, Dispose, releases the components container on an
 * explicit dispose and always hands off to the base Form so its own cleanup runs.
 */
using System.Collections;
using System.Collections.Generic;
using System.Drawing.Imaging;
using System.Windows.Forms;
using CanCommon;
using CANLib;
using CastorUSBLib;
using PeakCANLib;
using KvaserCANLib;
using SoftingCANLib;
using LoadLogFileCANLib;
using DBCMessageLogger;
using VectorCANLib;
using KomodoCANLib;
using Microsoft.Scripting.Hosting;
using GraphControl;


namespace CanLoggerApp
{
    public partial class CanPc : System.Windows.Forms.Form
    {
        /// <summary>
        /// Menu-strip fields. Each is a reference that stays null until assigned, so code touching
        /// a menu item before it is created throws NullReferenceException.
        /// </summary>
        private System.Windows.Forms.MenuStrip mainMenu1;
        private System.Windows.Forms.ToolStripMenuItem ui_fileMenu;
        private System.Windows.Forms.ToolStripSeparator ui_fileMenuSeparator1;
        private System.Windows.Forms.ToolStripMenuItem ui_openProjectMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_saveProjectAsMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_newProjectMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_helpMenu;
        private System.Windows.Forms.ToolStripMenuItem ui_resumeMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_aboutMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_canMenu;
        private System.Windows.Forms.ToolStripMenuItem ui_goOnBusMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_goOffBusMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_canSettingsMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_pauseMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_loggingMenu;
        private System.Windows.Forms.ToolStripMenuItem ui_exitMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_canLoggingSettingsMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_viewHelpMenuItem;
        private System.Windows.Forms.ToolStripSeparator ui_helpMenuSeparator1;
        private System.Windows.Forms.ToolStripMenuItem ui_loggingEnabledMenuItem;
        /// <summary>
        /// ToolBarButton belongs to the older ToolBar control family, not the ToolStrip family used
        /// by the ui_button fields further down, so the two kinds of button cannot be placed in the
        /// same strip.
        /// </summary>
        private System.Windows.Forms.ToolBarButton Separator;

        private System.Windows.Forms.ToolStripMenuItem ui_importLicenseMenuItem;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;
        
        /// <summary>
        /// Starts false, like every bool field here without an initializer, so the form begins in
        /// the off-bus state until this is set.
        /// </summary>
        private bool _isOnBus;
        private System.Windows.Forms.ToolBarButton Separator1;
        private System.Windows.Forms.ToolBarButton HelptoolBarButton;
        private System.Windows.Forms.ToolBarButton HexDectoolBarButton;
        private ModernMainToolStrip toolStripMainForm;
        /// <summary>
        /// ToolStrip buttons. As ToolStripItem objects they are not Controls, so they are shown
        /// only once added to a strip's Items collection.
        /// </summary>
        private System.Windows.Forms.ToolStripButton ui_buttonOnOffBus;
        private System.Windows.Forms.ToolStripButton ui_buttonnNumberBaseHex;
        private System.Windows.Forms.ToolStripButton ui_buttonStartStopTrace;
        private System.Windows.Forms.ToolStripButton ui_buttonHelp;
        private System.Windows.Forms.ToolStripButton ui_buttonFloatCurrentTab;
        private System.Windows.Forms.ToolStripButton ui_buttonFloatAllTabs;
        private System.Windows.Forms.ToolStripButton ui_buttonDockAllTabs;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparatorFloatGroup;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparatorFloating;
        private System.Windows.Forms.ToolStripDropDownButton ui_buttonSplitMode;
        private System.Windows.Forms.ToolStripMenuItem ui_splitSingleMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_splitTwoMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_splitTwoHorizontalMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_splitFourMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparatorSplit;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripButton ui_buttonDatabaseEditor;
        private System.Windows.Forms.ToolStripButton ui_buttonAssociateDatabase;
        private System.Windows.Forms.ToolStripMenuItem ui_databaseEditorMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_associateDatabaseMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_dbcLoggingMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_pauseBufferSizeMenuItem;
        /// <summary>
        /// Tab pages and the view controls they host. The view types come from the referenced GUI,
        /// graph and CANopen libraries.
        /// </summary>
        private System.Windows.Forms.TabPage ui_tabTrace;
        private System.Windows.Forms.TabPage ui_tabSend;
        private System.Windows.Forms.TabPage ui_tabData;
        private System.Windows.Forms.TabPage ui_tabGraph;
        private System.Windows.Forms.TabPage ui_tabStatistic;
        private GUILib.NSDataListView.DataListView ui_dataListView;
        private GUILib.StatisticView ui_statisticView;
        private PlotControl ui_graphCtrl;
        private GUILib.NSTraceListView.CTraceListView ui_TraceListView;
        private System.Windows.Forms.ToolStripMenuItem ui_reportBugMenuItem;
        private JALVAVEL.Windows.HeaderSection ui_InterpretationHeader;
        private GUILib.SendGridView ui_sendGridView;
        private System.Windows.Forms.TabPage ui_tabCANopenNodeScanner;
        private CANopenLibrary.CANopenNodeScanner ui_canOpenNodeScanner;
        private System.Windows.Forms.ToolStripMenuItem ui_viewMenu;
        private System.Windows.Forms.ToolStripMenuItem ui_floatingMenu;
        private System.Windows.Forms.ToolStripMenuItem ui_floatCurrentTabMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_floatAllTabsMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_dockAllTabsMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_resetFloatingLayoutMenuItem;
        private System.Windows.Forms.ToolStripSeparator ui_floatingMenuSeparator;
        private System.Windows.Forms.ToolStripMenuItem ui_traceTabMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_sendTabMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_dataTabMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_graphTabMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_statisticsTabMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_canOpenNodeScannerTabMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ui_licenseManagerMenuItem;
        private System.Windows.Forms.ToolStripButton ui_buttonSettings;
        private System.Windows.Forms.TabPage ui_tabScripting;
        private System.Windows.Forms.TextBox ScriptTextBox;
        private System.Windows.Forms.ToolStripMenuItem ui_scriptingTabMenuItem;
        private System.Windows.Forms.ContextMenuStrip pythonMenuStrip;
        private System.Windows.Forms.ToolStripMenuItem copyToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem pasteToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem cutToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem selectAllToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem undoToolStripMenuItem;
        private System.Windows.Forms.ToolStripButton ui_dataViewSettingsButton;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton ui_buttonNumberBaseDec;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
        private System.Windows.Forms.ToolStripButton ui_TraceViewFixedViewButton;
        private System.Windows.Forms.ToolStripButton ui_TraceViewShowGridsButton;
        private System.Windows.Forms.ToolStripButton ui_TraceViewDeltaTimeButton;
        private System.Windows.Forms.ToolStripButton ui_TraceViewClearDataButton;
        private System.Windows.Forms.ToolStripButton ui_TraceViewCopyToClipboardButton;
        private System.Windows.Forms.ToolStripButton ui_TraceViewShowColorsButton;
        private System.Windows.Forms.ToolStripButton ui_SendViewAddMessageButton;
        private System.Windows.Forms.ToolStripButton ui_SendViewRemoveButton;
        private System.Windows.Forms.ToolStripButton ui_SendViewRemoveAllButton;
        private System.Windows.Forms.ToolStripButton ui_dataViewClearValuesButton;
        private System.Windows.Forms.ToolStripButton ui_StatisticViewClearValuesButton;
        private System.Windows.Forms.ToolStripButton ui_CANopenNodeScannerResetButton;
        private System.Windows.Forms.ToolStripButton ui_TraceViewScrollViewButton;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator6;
        private System.Windows.Forms.ToolStripDropDownButton ui_TraceViewInterpretationDropDownButton;
        private System.Windows.Forms.ToolStripMenuItem ui_TraceViewInterpretationNone;
        private System.Windows.Forms.ToolStripMenuItem ui_TraceViewInterpretationCANopen;
        private System.Windows.Forms.ToolStripMenuItem ui_TraceViewInterpretationJ1939;
        private System.Windows.Forms.ToolStripDropDownButton ui_DataViewFontDropDownButton;
        private System.Windows.Forms.ToolStripMenuItem ui_DataViewNormalFont;
        private System.Windows.Forms.ToolStripMenuItem ui_DataViewLargeFont;
        private System.Windows.Forms.ToolStripSeparator ui_fileMenuSeparator2;
        private System.Windows.Forms.ToolStripMenuItem ui_saveProjectMenuItem;
        private System.Windows.Forms.ToolStripSeparator ui_fileMenuSeparator3;
        private System.Windows.Forms.ToolStripMenuItem ui_editMenu;
        private System.Windows.Forms.ToolStripSeparator ui_editMenuSeparator1;
        private System.Windows.Forms.ToolStripSeparator ui_loggingMenuSeparator1;
        private System.Windows.Forms.ToolStripSeparator ui_helpMenuSeparator2;
        /// <summary>
        /// Custom tab control type. Its behaviour is defined by that type, not by the standard
        /// TabControl settings.
        /// </summary>
        private ModernTabControl ui_tabControl;
        /// <summary>
        /// Status-bar labels. Each is a separate ToolStripStatusLabel, so one label's text can
        /// change without touching the others.
        /// </summary>
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusTracing;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusTracingState;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelSplit1;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelNumberFormat;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelNumberFormatState;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelSplit2;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelLogging;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelLoggingState;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelSplit3;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelScripting;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelPlayback;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelPlaybackBar;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelPlaybackState;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelPlaybackLoop;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelSplit5;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelScriptingState;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelSplit4;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelLicense;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelLicenseState;
        private System.Windows.Forms.StatusStrip statusStrip1;
        private System.Windows.Forms.ToolStripSeparator menuItem1;
        private ModernToolbarDivider modernToolbarDivider1;
        private ModernTabToolStrip ui_dataViewToolStrip;
        private ModernTabToolStrip ui_TraceViewToolStrip;
        private ModernTabToolStrip ui_SendViewToolStrip;
        private ModernTabToolStrip ui_StatisticViewToolStrip;
        private ModernTabToolStrip ui_CANopenNodeScannerToolStrip;
        private ModernToolbarDivider modernToolbarDivider2;
        private ModernToolbarDivider modernToolbarDivider3;
        private ModernToolbarDivider modernToolbarDivider4;
        private ModernToolbarDivider modernToolbarDivider5;
        /// <summary>
        /// A System.Windows.Forms.Timer raises Tick on the UI thread, so its handler may update the
        /// status labels directly. It raises nothing until Enabled is set or Start is called.
        /// </summary>
        private System.Windows.Forms.Timer _playbackStatusTimer;
        /// <summary>
        /// Null until a list is assigned. A foreach or Count on it before then throws.
        /// </summary>
        private List<IDevice> _CANDevicesList;
        /// <summary>
        /// Delegate fields start null. Invoking one while null throws NullReferenceException, so
        /// callers must test for null first or use ?.Invoke.
        /// </summary>
        private onLicenseExpiredDelegate _onLicenseExpiredDelegate;
        private DeviceUnplugged _DeviceUnpluggedDelegate;
        private DBCMessageLogger.DBCMessageLogger _dbcMessageLogger;
        private FileLogger _fileLogger;
        private StatisticConverter _statisticConverter;
        private SendHardwareGlue _sendHelper;
        /// <summary>
        /// Queue keeps messages in arrival order, so dequeuing replays them oldest first. The queue
        /// puts no upper limit on its own size; it grows as items are added.
        /// </summary>
        private Queue<CANLib.CanMessageData> _pauseBuffer;

        /// <summary>
        /// Two configuration fields of the same type, kept side by side so one can hold a second
        /// configuration alongside the other.
        /// </summary>
        private ConfXMLFileDef.cantrace_config _config;
        private ConfXMLFileDef.cantrace_config _savedConfig;
        /// <summary>
        /// Int field with default 0 until assigned.
        /// </summary>
        private int _tickCountOnGoingOnBus;
        /// <summary>
        /// Null until assigned. As a List, it keeps whatever order its items are inserted in.
        /// </summary>
        private List<TabPage> _tabPageOrder;
        private TabGrid _tabGrid;
        private TabFloatManager _floatManager;
        private List<IProtocolEngine> _protocolEngineList;
        /// <summary>
        /// ScriptScope from Microsoft.Scripting.Hosting holds the variables a hosted script runs
        /// against. Values set on the scope are visible to code executed in it, and names defined
        /// by that code can be read back from it.
        /// </summary>
        private ScriptScope _scriptScope;
        /// <summary>
        /// Explicitly initialised to false, which matches the bool default anyway.
        /// </summary>
        private bool funcError = false;
        private bool pythonOnBus = false;
        private bool _viewMenuLockedOnBus;
        private int importCount = 0;
        /// <summary>
        /// Unlike the neighbouring flags, this one starts true, so any code that tests it treats
        /// the condition as met until it is set to false.
        /// </summary>
        private bool pythonRecvFuncExists = true;
        /// <summary>
        /// Int default 0 until assigned.
        /// </summary>
        private int NumberOfActiveDevices;
        /// <summary>
        /// Sentinel shared by two fields of different types. As a constant, -1 converts exactly to
        /// -1.0 for the double field and -1L for the long field, so an equality test against
        /// UNINITIALIZED works for both.
        /// </summary>
        private const int UNINITIALIZED = -1;
        /// <summary>
        /// Null until allocated. Once created with new double[n], every element starts at 0.0.
        /// </summary>
        private double[] channelSyncTimeOffsets;
        /// <summary>
        /// Starts at the sentinel, i.e. -1.0, so a check such as initialChannelTimestamp ==
        /// UNINITIALIZED is true until a real value is stored.
        /// </summary>
        private double initialChannelTimestamp = UNINITIALIZED;
        /// <summary>
        /// Same sentinel, stored as -1L in a long.
        /// </summary>
        private long initialEnvironmentTimestamp = UNINITIALIZED;
        private bool channelsReadyToSynchronize = false;
        /// <summary>
        /// Starts true, while channelsReadyToSynchronize above starts false.
        /// </summary>
        private bool usingNormalPlayback = true;
        /// <summary>
        /// Null, not an empty string, until assigned, so string methods called on it before then
        /// throw.
        /// </summary>
        private string defaultScript;

        /// <summary>
        /// Static, so one reference is shared by every CanPc instance rather than held per form,
        /// and it lives as long as the type stays loaded.
        /// </summary>
        static private SplashScreen mySplash;
        private bool isPaused;

        private System.Windows.Forms.ToolStripSeparator ui_helpMenuSeparator3;


        /// <summary>
        /// Int default 0 until assigned.
        /// </summary>
        private int _playbackBarValue;
        /// <summary>
        /// Compile-time constant with the value 100. Uses of it are replaced by the literal when
        /// compiled.
        /// </summary>
        private const int PlaybackBarTrackWidth = 100;

        /// <summary>
        /// With no access modifier, a class member in C# is private, so this field is as private as
        /// the others. It starts false.
        /// </summary>
        bool _errorHaltRunned = false;
        /// <summary>
        /// Int field. Without an initializer it starts at 0.
        /// </summary>
        private int m_iNumberBase;


        /// <summary>
        /// Overrides Form.Dispose(bool). disposing is true on an explicit Dispose call and false on
        /// the finalizer path, where other managed objects must not be touched.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // Managed resources are released only on the explicit path; on the finalizer path this
            // block is skipped.
            if( disposing )
            {
                // The null check guards against a form that never created the container. Without
                // it, Dispose would throw NullReferenceException.
                if(components != null)
                {
                    // Disposing the container also disposes every component that was added to it.
                    components.Dispose();
                }
            }
            // Placed outside the if so the base Form cleanup runs on both paths, whether disposing
            // is true or false.
            base.Dispose( disposing );
        }
    }
}
