using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

using CANLib;
using CanCommon;
using ConfigurationXMLParser;
using ConfXMLFileDef;
using GUILib;
using LoadLogFileCANLib;

namespace CanLoggerApp
{
    /// <summary>
    /// Start-up, project files, going on and off the bus, the path of a frame to the views, pause,
    /// tabs and the status bar.
    /// </summary>
    public partial class CanPc : Form
    {
        private static readonly object splashLock = new object();
        private static bool splashDone;

        /// <summary>
        /// The window's state before any project was opened; New Project goes back to it.
        /// </summary>
        private cantrace_config _defaultProject;

        /// <summary>
        /// The views of the tabs shown, docked or floating; frames go to these.
        /// </summary>
        private ICANDataGUIInterface[] _activeViews = new ICANDataGUIInterface[0];

        #region Start-up and closing

        private static void StartSplash()
        {
            lock (splashLock)
            {
                if (splashDone)
                {
                    return;
                }
                mySplash = new SplashScreen();
            }
            Application.Run(mySplash);
        }

        private static void CloseSplash()
        {
            lock (splashLock)
            {
                splashDone = true;
                if (mySplash != null)
                {
                    mySplash.CloseSplash();
                }
            }
        }

        /// <summary>
        /// Opens the project given on the command line, else the last one, then applies tabs=,
        /// deftab= and onbus=.
        /// </summary>
        private void CanPc_Load(object sender, EventArgs e)
        {
            CloseSplash();
            SwitchTab();
            _defaultProject = new cantrace_config(_config.log);
            CopySettingsToParser(_defaultProject);
            MakeCopyOfTheActiveProject();

            string projectFile = _cmlProjectFileName != string.Empty ? _cmlProjectFileName : _projectFilePath;
            if (projectFile != string.Empty && File.Exists(projectFile))
            {
                OpenProjectFile(Path.GetFullPath(projectFile));
            }
            ApplyCommandLineTabs(cmdlineTabs, cmdlineDeftab);
            if (IsYes(cmdlineOnbus))
            {
                GoOnOffBus_Click(this, EventArgs.Empty);
            }
        }

        private static bool IsYes(string value)
        {
            string v = (value ?? "").Trim().ToLowerInvariant();
            return v == "1" || v == "true" || v == "yes" || v == "on";
        }

        /// <summary>
        /// The name a tab has on the command line: its text without spaces, in lower case, e.g.
        /// "trace" or "canopennodescanner".
        /// </summary>
        private static string CommandLineTabName(TabPage page)
        {
            return page.Text.Replace(" ", "").ToLowerInvariant();
        }

        /// <summary>
        /// tabs= lists the tabs to show, separated by commas; the others are hidden. deftab= names
        /// the tab to select.
        /// </summary>
        private void ApplyCommandLineTabs(string tabs, string defaultTab)
        {
            if (!string.IsNullOrEmpty(tabs))
            {
                string[] wanted = tabs.ToLowerInvariant().Split(',').Select(t => t.Trim()).ToArray();
                ShowTabs(_tabPageOrder.Where(p => wanted.Contains(CommandLineTabName(p))).ToList());
            }
            if (!string.IsNullOrEmpty(defaultTab))
            {
                TabPage page = ActiveTabPages().FirstOrDefault(p => CommandLineTabName(p) == defaultTab.Trim().ToLowerInvariant());
                if (page != null)
                {
                    SelectTab(page);
                }
            }
        }

        private void SelectTab(TabPage page)
        {
            int section = _tabGrid.SectionIndexOf(page);
            if (section >= 0)
            {
                _tabGrid.Sections[section].SelectedTab = page;
            }
        }

        /// <summary>
        /// Asks whether to save a changed project. False when the user cancels.
        /// </summary>
        private bool AskToSaveProject(string caption)
        {
            if (!ActiveProjectWasChanged())
            {
                return true;
            }
            DialogResult result = ModernMessageBox.Show("Should the active project be saved?", caption,
                MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
            if (result == DialogResult.Cancel)
            {
                return false;
            }
            if (result == DialogResult.Yes)
            {
                Save(this, EventArgs.Empty);
            }
            return true;
        }

        private void ExitMenuItem_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void CanPc_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (!AskToSaveProject("Exit"))
            {
                e.Cancel = true;
                return;
            }
            if (_isOnBus)
            {
                GoOffBus();
            }
            CloseAllOpenChannels();
            foreach (IDevice dev in _CANDevicesList)
            {
                dev.Dispose();
            }
            _playbackStatusTimer.Stop();
            Properties.Settings.Default.cantrace_app_set_defLocation = FormStartPosition.Manual;
            Properties.Settings.Default.Save();
        }

        #endregion

        #region Project files

        private void NewProjMenuItem_Click(object sender, EventArgs e)
        {
            if (!AskToSaveProject("New Project"))
            {
                return;
            }
            if (_isOnBus)
            {
                GoOffBus();
            }
            CloseAllOpenChannels();
            ui_canOpenNodeScanner.ClearData();
            DataBasesManager.Instance.Clear();
            _config.clearData();
            CopySettingsFromParser(_defaultProject);
            UpdateProjectFileNameAndAppTitle(string.Empty);
            MakeCopyOfTheActiveProject();
        }

        /// <summary>
        /// Opens a project file; a file that can't be read or applied is reported and the program
        /// goes on.
        /// </summary>
        private void OpenProjectFile(string fileName)
        {
            try
            {
                CloseAllOpenChannels();
                ui_canOpenNodeScanner.ClearData();
                OpenXmlFile(fileName);
            }
            catch (Exception ex)
            {
                log.Error("Opening project " + fileName, ex);
                ModernMessageBox.Show("The project file \"" + fileName + "\" could not be opened:\n" + ex.Message,
                    "Error Opening Project", MessageBoxButtons.OK, MessageBoxIcon.Error);
                UpdateProjectFileNameAndAppTitle(string.Empty);
            }
        }

        /// <summary>
        /// True when the window's settings differ from the project as last opened or saved.
        /// </summary>
        private bool ActiveProjectWasChanged()
        {
            cantrace_config current = new cantrace_config(_config.log);
            CopySettingsToParser(current);
            return !current.isSameAs(_savedConfig);
        }

        private void MakeCopyOfTheActiveProject()
        {
            _savedConfig = new cantrace_config(_config.log);
            CopySettingsToParser(_savedConfig);
        }

        /// <summary>
        /// The inverse of CopySettingsToParser: devices, databases, the views' settings, the
        /// script, the tabs and their layout and the pause buffer size.
        /// </summary>
        private void CopySettingsFromParser(cantrace_config xmlConfig)
        {
            log.Debug("CopySettingsFromParser");

            LoadDeviceSettings(xmlConfig);
            InformAvailableChannelsToAllControls();

            List<DatabaseGridObj> databases = xmlConfig._cantraceDatabase.associateDatabaseList
                .Where(d => d.NAME != null && !d.NAME.Contains("Internal"))
                .Select(d => new DatabaseGridObj(d.NAME, d.DatabaseFilePath, d.ASSIGNEDCHANNEL, canProtocol.Undefined))
                .ToList();
            DataBasesManager.Instance.LoadDatabases(databases);

            _dbcMessageLogger.DestinationDirectory = xmlConfig._DBCLogger.DESTINATIONDIRECTORY;
            _dbcMessageLogger.IsActivated = xmlConfig._DBCLogger.ISACTIVATED;
            _dbcMessageLogger.IsLoggingAllKnownMessages = xmlConfig._DBCLogger.ISLOGGINGALLKNOWNMESSAGES;

            foreach (TabPage tp in _tabPageOrder)
            {
                foreach (Control ctrl in tp.Controls)
                {
                    if (ctrl is ICANDataGUIInterface)
                    {
                        ((ICANDataGUIInterface)ctrl).SetLoadedConfigurationToControl(ref xmlConfig);
                        ((ICANDataGUIInterface)ctrl).RefreshControlData();
                    }
                    if (ctrl == ScriptTextBox)
                    {
                        ScriptTextBox.Text = (xmlConfig._scriptingTabConfig.Script ?? "").Replace("\n", Environment.NewLine);
                    }
                }
            }

            var shown = new List<TabPage>();
            if (xmlConfig._showTabs.TRACETAB) shown.Add(ui_tabTrace);
            if (xmlConfig._showTabs.SENDTAB) shown.Add(ui_tabSend);
            if (xmlConfig._showTabs.DATATAB) shown.Add(ui_tabData);
            if (xmlConfig._showTabs.GRAPHTAB) shown.Add(ui_tabGraph);
            if (xmlConfig._showTabs.STATISTICTAB) shown.Add(ui_tabStatistic);
            if (xmlConfig._showTabs.CANOPENNODESCANNER) shown.Add(ui_tabCANopenNodeScanner);
            if (xmlConfig._showTabs.SCRIPTINGTAB) shown.Add(ui_tabScripting);
            ShowTabs(shown);
            LoadTabLayout(xmlConfig);

            // A project with logging active logs only behind the licence check.
            LoggingToFile = xmlConfig.log.LoggingActive;

            if (xmlConfig._generalSettings.PAUSEBUFFERSIZE > 0)
            {
                _pauseMaxLength = xmlConfig._generalSettings.PAUSEBUFFERSIZE;
            }
        }

        /// <summary>
        /// Builds the device list from the project: one device per software channel, in order.
        /// A device that can't be created stays unassigned.
        /// </summary>
        private void LoadDeviceSettings(cantrace_config xmlConfig)
        {
            List<IDevice> oldDevices = _CANDevicesList;
            if (xmlConfig._hardwareInterfases.activeCanInterfaseList.Count == 0)
            {
                InizialiseHWSettings();
            }
            else
            {
                var devices = new List<IDevice>();
                foreach (active_can_interface aci in xmlConfig._hardwareInterfases.activeCanInterfaseList)
                {
                    devices.Add(CreateDeviceFromSettings(aci, devices.Count));
                }
                _CANDevicesList = devices;
            }
            _sendHelper.SetCanDeviceList(_CANDevicesList);
            foreach (IDevice dev in oldDevices)
            {
                dev.Dispose();
            }
        }

        private IDevice CreateDeviceFromSettings(active_can_interface aci, int softwareChannel)
        {
            IDevice dev = null;
            string vendor = aci.VENDORNAME ?? "";
            if (vendor.Contains("Play log file") || vendor.Contains("LoggingFromFile"))
            {
                LoadLogFileDevice player = new LoadLogFileDevice("Play log file");
                player.LogFileName = aci.LOGFILENAME ?? "";
                player.RealTimeLogPlayBack = aci.REALTIMELOGPLAYBACK;
                player.LoopPlayback = aci.LOOPPLAYBACK;
                player.PlaybackChannel = aci.PLAYBACKCHANNEL;
                dev = player;
            }
            else
            {
                try
                {
                    dev = DeviceManager.Instance.CreateDevice(vendor, aci.SERIALNUMBER, aci.INSTANCENAME);
                    // A device made from its name finds its hardware here, or opens as unplugged.
                    if (dev != null)
                    {
                        dev.CheckPluggedIn();
                    }
                }
                catch (Exception ex)
                {
                    log.Error("Creating device " + vendor + " " + aci.SERIALNUMBER, ex);
                }
                if (dev == null)
                {
                    dev = new UnAssignedDevice();
                }
            }
            dev.SoftwareChannel = softwareChannel;
            dev.isActive = aci.CHANNELACTIVE;
            dev.isSilent = aci.SILENT;
            dev.isCanFd = aci.CANFDACTIVE;
            if (!dev.isCanFd)
            {
                if (aci.CANBUSSPEED > 0) dev.Bitrate = (uint)aci.CANBUSSPEED;
                if (!string.IsNullOrEmpty(aci.SAMPLINGPOINT)) dev.SamplePoint = aci.SAMPLINGPOINT;
            }
            else
            {
                if (aci.CANBUSSPEED > 0) dev.CanFdNominalBitrate = (uint)aci.CANBUSSPEED;
                if (aci.CANFDBUSSPEED > 0) dev.CanFdDataBitrate = (uint)(aci.CANFDBUSSPEED / 1000000);
                if (!string.IsNullOrEmpty(aci.SAMPLINGPOINT)) dev.SamplePointFdNominal = aci.SAMPLINGPOINT;
                if (!string.IsNullOrEmpty(aci.SAMPLINGPOINTFD)) dev.SamplePointFdData = aci.SAMPLINGPOINTFD;
            }
            return dev;
        }

        #endregion

        #region Channels, databases and pause buffer

        /// <summary>
        /// Tells the views and the database manager the software channels, "0" to the last one,
        /// and the views which of them are active and CAN FD.
        /// </summary>
        private void InformAvailableChannelsToAllControls()
        {
            string[] channels = Enumerable.Range(0, _CANDevicesList.Count).Select(i => i.ToString()).ToArray();
            bool[] canFd = _CANDevicesList.Select(d => d.isCanFd).ToArray();
            DataBasesManager.Instance.SetAvailableChannels(channels);
            ui_sendGridView.SetActiveDevices(_CANDevicesList.Select(d => d.isActive).ToArray());
            foreach (TabPage tp in _tabPageOrder)
            {
                foreach (Control ctrl in tp.Controls)
                {
                    if (ctrl is ICANDataGUIInterface)
                    {
                        ((ICANDataGUIInterface)ctrl).SetFDFormatindicator(canFd);
                        ((ICANDataGUIInterface)ctrl).SetAvailableChannels(channels);
                    }
                }
            }
        }

        private void Settings_Click(object sender, EventArgs e)
        {
            if (_isOnBus)
            {
                return;
            }
            using (ChannelSettingsForm form = new ChannelSettingsForm(_CANDevicesList, DeviceManager.Instance.ListAvailableDevices()))
            {
                if (form.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                foreach (IDevice dev in _CANDevicesList.Where(d => !form.Devices.Contains(d)))
                {
                    dev.Dispose();
                }
                _CANDevicesList = form.Devices;
            }
            _sendHelper.SetCanDeviceList(_CANDevicesList);
            InformAvailableChannelsToAllControls();
        }

        private void ui_miPauseBufferSize_Click(object sender, EventArgs e)
        {
            using (PauseBufferSizeForm form = new PauseBufferSizeForm(_pauseMaxLength))
            {
                if (form.ShowDialog(this) == DialogResult.OK)
                {
                    _pauseMaxLength = form.BufferSize;
                }
            }
        }

        #endregion

        #region On and off the bus

        private void GoOnOffBus_Click(object sender, EventArgs e)
        {
            if (_isOnBus)
            {
                GoOffBus();
                return;
            }
            try
            {
                GoOnBus();
            }
            catch (CANException ex)
            {
                log.Info("Going on bus cancelled", ex);
            }
        }

        private void GoOffBusMenu_Click(object sender, EventArgs e)
        {
            GoOffBus();
        }

        /// <summary>
        /// Opens every active device, subscribes to its events and starts it listening. A device
        /// that fails is replaced by an unassigned one and reported; the others go on.
        /// </summary>
        private void GoOnBus()
        {
            if (LoggingToFile)
            {
                ActivateLogging();
            }
            _errorHaltRunned = false;
            _tickCountOnGoingOnBus = Environment.TickCount;
            _statisticCounter.Clear();
            lock (_pauseBuffer)
            {
                _pauseBuffer.Clear();
                isPaused = false;
            }

            var brokenDevices = new List<IDevice>();
            string errors = "";
            NumberOfActiveDevices = 0;
            // Frames that come in before the script has run wait for it in ScriptReceive, so its
            // receive function gets them all.
            lock (_scriptLock)
            lock (_CANDevicesList)
            {
                foreach (IDevice dev in _CANDevicesList)
                {
                    _statisticCounter.SetBusSpeed(dev.SoftwareChannel, dev.isCanFd ? dev.CanFdNominalBitrate : dev.Bitrate,
                        dev.isCanFd ? dev.CanFdDataBitrate * 1000000 : 0);
                    if (!dev.isActive)
                    {
                        continue;
                    }
                    try
                    {
                        dev.CanMessageEvent += ProcessNewMessage;
                        dev.onCANChipStateChange += myDevice_onCANChipStateChange;
                        dev.forceCANtraceToGoOffBusHandle += GoOffBus;
                        dev.onDeviceUnplugged += _DeviceUnpluggedDelegate;
                        // A device read from a project finds its hardware here.
                        dev.CheckPluggedIn();
                        dev.OpenChannel();
                        dev.GoOnBus();
                        NumberOfActiveDevices++;
                    }
                    catch (Exception ex) when (ex is CANException || ex is CANHardwareException)
                    {
                        log.Error("Going on bus", ex);
                        UnsubscribeDevice(dev);
                        brokenDevices.Add(dev);
                        errors += dev.Name + ": " + ex.Message + "\n";
                    }
                }
                RemoveBrokenDevices(brokenDevices);

                brokenDevices.Clear();
                foreach (IDevice dev in _CANDevicesList.Where(d => d.isActive).ToList())
                {
                    try
                    {
                        dev.StartListening();
                    }
                    catch (Exception ex) when (ex is CANException || ex is CANHardwareException)
                    {
                        log.Error("Going on bus", ex);
                        UnsubscribeDevice(dev);
                        brokenDevices.Add(dev);
                        errors += dev.Name + ": " + ex.Message + "\n";
                        NumberOfActiveDevices--;
                    }
                }
                RemoveBrokenDevices(brokenDevices);
                _isOnBus = true;
                SetOnOffBusControls(true);
                // The script runs once every channel is on bus and listening and the views are
                // set for the run, so the frames it sends are seen.
                StartScript();
            }
            if (errors.Length > 0)
            {
                ModernMessageBox.Show(this, errors, "Hardware error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void UnsubscribeDevice(IDevice dev)
        {
            dev.CanMessageEvent -= ProcessNewMessage;
            dev.onCANChipStateChange -= myDevice_onCANChipStateChange;
            dev.forceCANtraceToGoOffBusHandle -= GoOffBus;
            dev.onDeviceUnplugged -= _DeviceUnpluggedDelegate;
        }

        /// <summary>
        /// Stops every active device. Devices ask for this from their own threads, e.g. at the end
        /// of a played file, so it runs on the GUI thread.
        /// </summary>
        private void GoOffBus()
        {
            if (InvokeRequired)
            {
                BeginInvoke(new MethodInvoker(GoOffBus));
                return;
            }
            if (!_isOnBus)
            {
                return;
            }
            var brokenDevices = new List<IDevice>();
            lock (_CANDevicesList)
            {
                foreach (IDevice dev in _CANDevicesList)
                {
                    if (!dev.isActive)
                    {
                        continue;
                    }
                    try
                    {
                        dev.StopListening();
                        dev.GoOffBus();
                    }
                    catch (Exception ex) when (ex is CANException || ex is CANHardwareException)
                    {
                        log.Error("Going off bus", ex);
                        brokenDevices.Add(dev);
                    }
                    UnsubscribeDevice(dev);
                }
                RemoveBrokenDevices(brokenDevices);
            }
            MainAppSetOffbus();
        }

        /// <summary>
        /// The window's side of going off the bus: buffered frames are shown, files closed and the
        /// controls set back.
        /// </summary>
        private void MainAppSetOffbus()
        {
            _isOnBus = false;
            if (isPaused)
            {
                ResumeTrace();
            }
            if (LoggingToFile)
            {
                UnActivateLogging();
            }
            _dbcMessageLogger.CloseFiles();
            StopScript();
            SetOnOffBusControls(false);
        }

        private void SetOnOffBusControls(bool onBus)
        {
            ui_sendGridView.SetActiveDevices(_CANDevicesList.Select(d => d.isActive).ToArray());
            // The protocol engines reassemble the transport sessions they are handed while on bus.
            foreach (IProtocolEngine engine in _protocolEngineList)
            {
                if (onBus)
                {
                    engine.Activate("main window");
                }
                else
                {
                    engine.DeActivate();
                }
            }
            foreach (ICANDataGUIInterface view in _activeViews)
            {
                view.SetCtrlOnOffBusState(onBus);
            }
            ui_goOnBusMenuItem.Enabled = !onBus;
            ui_goOffBusMenuItem.Enabled = onBus;
            // F2 belongs to whichever of Start and Stop is enabled.
            ui_goOnBusMenuItem.ShortcutKeys = onBus ? Keys.None : Keys.F2;
            ui_goOffBusMenuItem.ShortcutKeys = onBus ? Keys.F2 : Keys.None;
            ui_pauseMenuItem.Enabled = onBus;
            ui_resumeMenuItem.Enabled = false;
            ui_buttonStartStopTrace.Enabled = onBus;
            ui_buttonOnOffBus.ToolTipText = onBus ? "Stop Trace" : "Start Trace";
            ui_buttonOnOffBus.ForeColor = onBus ? ModernColors.Red : ModernColors.Green;
            ui_canSettingsMenuItem.Enabled = !onBus;
            ui_buttonSettings.Enabled = !onBus;
            ui_newProjectMenuItem.Enabled = !onBus;
            ui_openProjectMenuItem.Enabled = !onBus;
            toolStripStatusTracingState.Text = onBus ? "Tracing" : "Stopped";
            toolStripStatusTracingState.ForeColor = onBus ? ModernColors.Green : ModernColors.Red;
            _viewMenuLockedOnBus = onBus;
            UpdateViewMenuEnabled();
            toolStripMainForm.Invalidate();
        }

        /// <summary>
        /// One frame from a device or a protocol engine: counted, logged, handed to the J1939
        /// engine, and shown in the views, or kept in the pause buffer while paused. Runs on the
        /// device's thread.
        /// </summary>
        private void ProcessNewMessage(CanMessageData canMessage)
        {
            // A frame the log player plays onto a bus channel is sent there; the views see it
            // when the adapter echoes it.
            if (canMessage.IsPlayback)
            {
                _sendHelper.OnSendCanMessage(canMessage);
                return;
            }
            // The views judge how fresh a value is from when it arrived.
            canMessage.ArriveTime = Environment.TickCount;
            if (!canMessage.IsInternal)
            {
                _statisticCounter.CountFrame(canMessage);
            }
            if (LoggingToFile)
            {
                _fileLogger.LogMessage(canMessage, _config.log);
            }
            _dbcMessageLogger.LogMessage(canMessage);
            if (!canMessage.IsInternal)
            {
                foreach (IProtocolEngine engine in _protocolEngineList)
                {
                    engine.ProcessNewCanFrame(canMessage);
                }
            }
            ScriptReceive(canMessage);
            lock (_pauseBuffer)
            {
                if (isPaused)
                {
                    // A full buffer drops its oldest frame.
                    if (_pauseBuffer.Count >= _pauseMaxLength)
                    {
                        _pauseBuffer.Dequeue();
                    }
                    // A copy: a driver may reuse and clear its frame object after the event.
                    _pauseBuffer.Enqueue(new CanMessageData(canMessage));
                    return;
                }
                // One frame at a time reaches the views, whichever channel's thread brings it.
                foreach (ICANDataGUIInterface view in _activeViews)
                {
                    view.SendCANFrame(canMessage);
                }
            }
        }

        private void myDevice_onCANChipStateChange(ChipInfo stateInfo)
        {
            if (stateInfo.CHANNEL >= 0 && stateInfo.CHANNEL < _channelChipStates.Length)
            {
                _channelChipStates[stateInfo.CHANNEL] = stateInfo.CHIPSTATE;
            }
            _possibleToGoOnBus = !_channelChipStates.Contains(ECHIPSTATE.BUSOFF);
            log.Debug("Channel " + stateInfo.CHANNEL + " chip state " + stateInfo.STATEINFOSTRING);
        }

        /// <summary>
        /// An unplugged device takes every channel off the bus, as a hardware error does.
        /// </summary>
        private void DeviceUnplugged(object sender)
        {
            ErrorHalt(sender as IDevice, "was unplugged.");
        }

        #endregion

        #region Pause

        private void PauseTraceMenu_Click(object sender, EventArgs e)
        {
            PauseTrace();
        }

        private void StartTraceMenuAfterPause_Click(object sender, EventArgs e)
        {
            ResumeTrace();
        }

        private void PauseTracing_Click(object sender, EventArgs e)
        {
            if (isPaused)
            {
                ResumeTrace();
            }
            else
            {
                PauseTrace();
            }
        }

        private void PauseTrace()
        {
            if (!_isOnBus)
            {
                return;
            }
            lock (_pauseBuffer)
            {
                isPaused = true;
            }
            foreach (ICANDataGUIInterface view in _activeViews)
            {
                view.SetPause(true);
            }
            ui_pauseMenuItem.Enabled = false;
            ui_resumeMenuItem.Enabled = true;
            ui_buttonStartStopTrace.ToolTipText = "Resume Trace";
            toolStripStatusTracingState.Text = "Paused";
            toolStripStatusTracingState.ForeColor = ModernColors.Brown;
        }

        /// <summary>
        /// Shows the frames kept while paused, oldest first, then the live ones again.
        /// </summary>
        private void ResumeTrace()
        {
            foreach (ICANDataGUIInterface view in _activeViews)
            {
                view.SetPause(false);
            }
            lock (_pauseBuffer)
            {
                isPaused = false;
                while (_pauseBuffer.Count > 0)
                {
                    CanMessageData frame = _pauseBuffer.Dequeue();
                    foreach (ICANDataGUIInterface view in _activeViews)
                    {
                        view.SendCANFrame(frame);
                    }
                }
            }
            ui_pauseMenuItem.Enabled = _isOnBus;
            ui_resumeMenuItem.Enabled = false;
            ui_buttonStartStopTrace.ToolTipText = "Pause Trace";
            toolStripStatusTracingState.Text = _isOnBus ? "Tracing" : "Stopped";
            toolStripStatusTracingState.ForeColor = _isOnBus ? ModernColors.Green : ModernColors.Red;
        }

        #endregion

        #region Tabs, number base and help

        /// <summary>
        /// Shows exactly the given tabs: the others are taken out of the grid and their windows.
        /// </summary>
        private void ShowTabs(IList<TabPage> pages)
        {
            foreach (TabPage page in _tabPageOrder)
            {
                bool shown = ActiveTabPages().Contains(page);
                if (pages.Contains(page) && !shown)
                {
                    _tabGrid.InsertTab(page, 0, false);
                }
                else if (!pages.Contains(page) && shown)
                {
                    _floatManager.Release(page);
                    _tabGrid.RemoveTab(page);
                }
            }
            SwitchTab();
        }

        private void ui_tabMenuItem_Popup(object sender, EventArgs e)
        {
            IList<TabPage> active = ActiveTabPages();
            foreach (ToolStripMenuItem item in ui_viewMenu.DropDownItems.OfType<ToolStripMenuItem>())
            {
                item.Checked = active.Contains(TabPageForViewMenuItem(item));
            }
        }

        private void tabControl_SelectedIndexChanged(object sender, EventArgs e)
        {
            mainMenu1.SuspendLayout();
            SwitchTab();
            mainMenu1.ResumeLayout();
        }

        /// <summary>
        /// Shows the menus of the selected tab's views only, and takes note of the views shown.
        /// </summary>
        private void SwitchTab()
        {
            if (_tabGrid == null || _floatManager == null)
            {
                return;
            }
            foreach (TabPage page in _tabPageOrder)
            {
                foreach (Control ctrl in page.Controls)
                {
                    if (ctrl is ICANDataGUIInterface)
                    {
                        ((ICANDataGUIInterface)ctrl).SetMenuItemVisible(false);
                    }
                }
            }
            InitializeVisibleMenuItem();
            _activeViews = ActiveTabPages().SelectMany(p => p.Controls.OfType<ICANDataGUIInterface>()).ToArray();
        }

        private void ChangeToDec(object sender, EventArgs e)
        {
            DecSelected();
        }

        private void ChangeToHex(object sender, EventArgs e)
        {
            HexSelected();
        }

        private void menuItem5_Click(object sender, EventArgs e)
        {
            showHelpForTab(null);
        }

        #endregion

        #region Playback status

        /// <summary>
        /// Shows how far the active log player got, whether it plays, and whether it loops.
        /// </summary>
        private void UpdatePlaybackStatus()
        {
            LoadLogFileDevice player = _CANDevicesList == null ? null
                : _CANDevicesList.OfType<LoadLogFileDevice>().FirstOrDefault(d => d.isActive);
            string state;
            int value = 0;
            bool loop = false;
            if (player == null)
            {
                state = "N/A";
            }
            else
            {
                value = player.PlaybackProgress;
                loop = player.LoopPlayback;
                state = !_isOnBus ? "Stopped" : (isPaused ? "Paused" : "Playing");
            }
            if (toolStripStatusLabelPlaybackState.Text != state)
            {
                toolStripStatusLabelPlaybackState.Text = state;
            }
            if (toolStripStatusLabelPlaybackLoop.Visible != loop)
            {
                toolStripStatusLabelPlaybackLoop.Visible = loop;
            }
            if (_playbackBarValue != value)
            {
                _playbackBarValue = value;
                toolStripStatusLabelPlaybackBar.Invalidate();
            }
        }

        private void toolStripStatusLabelPlaybackBar_Paint(object sender, PaintEventArgs e)
        {
            int height = 8;
            int top = (toolStripStatusLabelPlaybackBar.Height - height) / 2;
            Rectangle track = new Rectangle(0, top, PlaybackBarTrackWidth, height);
            using (SolidBrush back = new SolidBrush(SystemColors.ControlLight))
            using (SolidBrush fill = new SolidBrush(ModernColors.Green))
            {
                e.Graphics.FillRectangle(back, track);
                e.Graphics.FillRectangle(fill, new Rectangle(0, top, PlaybackBarTrackWidth * Math.Max(0, Math.Min(100, _playbackBarValue)) / 100, height));
            }
        }

        #endregion
    }
}
