using System;
using System.IO;
using System.Collections.Generic;
using System.Diagnostics;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Serialization;

// Own written code
using ConfigurationXMLParser;

using CastorUSBLib;
using DBCMessageLogger;
using GraphControl;
using GUILib;
using J1939;
using PeakCANLib;
using KvaserCANLib;
using SoftingCANLib;
using LoadLogFileCANLib;
using KomodoCANLib;
using VectorCANLib;

using CANLib;
using CanCommon;

// CANopen
using CANopenLibrary;

using LogWrapper;

using Microsoft.Scripting;
using Microsoft.Scripting.Hosting;
using IronPython;
using IronPython.Hosting;
using System.Linq;
using ConfXMLFileDef;

namespace CanLoggerApp
{
    public partial class CanPc : Form
    {
        //***********************************************************************
        // AssociateDatabaseForm
        //***********************************************************************
        private void onAssociateDatabase(Object sender, System.EventArgs e)
        {
            this.AssociateDatabaseForm();    
        }
        
        	/// <summary>
        	/// Shows an error message box on GUI thread.
        	/// </summary>
        	/// <param name="ex">The exception, whose message is shown to user.</param>
            private void showErrorMessageWithInvoke(Exception ex, string errorHeader)
            {
                // BeginInvoke queues this same call on the GUI thread and returns at once, so a
                // worker thread that reports an error never waits for the user to close the box.
                if (this.InvokeRequired)
                {
                    this.BeginInvoke(new MethodInvoker(delegate()
                    {
                        this.showErrorMessageWithInvoke(ex, errorHeader);
                    }));
                    return;
                }
                
                // With a 1 ms wait, an error that arrives while another box is open is dropped
                // rather than queued. The handle is set again only after the box closes, so at
                // most one such box is open at a time.
                if (_errorMessageWithInvokeMutex.WaitOne(1, false))
                {
                    // The exception is used only for its message text; the caption is always
                    // "Error sending", whatever errorHeader holds.
                    ModernMessageBox.Show(this, ex.Message.ToString(), "Error sending",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error,
                    MessageBoxDefaultButton.Button1,
                    (MessageBoxOptions)0);
                    
                    _errorMessageWithInvokeMutex.Set();
                }
            }

				/// <summary>
				/// Try to close all CAN channels.
				/// Only the one that is used and works tries to close. Broken ones are replaced with UnAssigned device.
				/// If project is empty this is run too, so there is no problem if the device that is set to go off bus is removed. Minimum is one device from UnAssignDevice class.
				/// So no null reference check is not need for device.
				/// </summary>
				/// <param name="dev">The device that failed.</param>
				/// <param name="errorText">Error text that will be shown to use if the device is a proper one.</param>
				private void ErrorHalt(IDevice dev, string errorText)
				{
					// The whole halt runs on the GUI thread, because it changes control state and
					// shows a modal box. Calls from device threads are re-posted and return
					// immediately.
					if (InvokeRequired)
					{
						this.BeginInvoke(new MethodInvoker(delegate()
						{
							ErrorHalt(dev, errorText);
						}));
						return;
					}
					
					log.Debug("Error halt");
					
					// Protect against several simultaneously running ErrorHalt
					if (!_errorHaltRunned)
                    {
                        // Get name of the device that causes error.
                        String errorDevice = null;
                        // dev may be null. In that case the channels are still taken off bus, but
                        // no hardware error box is shown.
                        if (dev != null)
                        {
                            errorDevice = dev.Name;

                            // The name may contain trailing characters after a null character, so cut those here.
                            if (errorDevice.IndexOf('\0') >= 0)
                            {
                                // Everything from the first null character onward is dropped. For
                                // example, "Dev1\0xyz" becomes "Dev1".
                                errorDevice = errorDevice.Remove(errorDevice.IndexOf('\0'));
                            }
                        }// dev was not null.

                        lock (_CANDevicesList)
                        {
                            _errorHaltRunned = true;// All other threads returns directly while this occures the first time.
                            
                            // This is cleared before any device is touched, so the form counts as
                            // off bus even if a device throws below.
                            _isOnBus = false;

                            // This is used for not to break List interator. There it is not possible to change the content that is been iterated.
                            List<IDevice> brokenCanDevices = new List<IDevice>();

                            // Set all controls to off bus state.
                            foreach (TabPage activeTP in this.ActiveTabPages())
                            {
                                foreach (Control activeControl in activeTP.Controls)
                                {
                                    if (activeControl is CanCommon.ICANDataGUIInterface)
                                    {
                                        ((CanCommon.ICANDataGUIInterface)activeControl).SetCtrlOnOffBusState(false);
                                    }
                                } // foreach(Control...)
                            } // foreach(TabPage...)


                            foreach (CANLib.IDevice currentDevice in _CANDevicesList)
                            {
                                try
                                {
                                    if (currentDevice.isActive && currentDevice.isPluggedIn)
                                    {                                        
                                        // The order is stop listening, leave the bus, then detach
                                        // the handlers. The -= works with a new delegate instance
                                        // because delegates compare equal by target and method.
                                        currentDevice.StopListening();
                                        currentDevice.GoOffBus();
                                        currentDevice.CanMessageEvent -= new CANLib.NewCanMsgDelegate(this.ProcessNewMessage);
                                        
                                        currentDevice.onCANChipStateChange -=
                                            new CANLib.CANChipStateChangeDelegate(this.myDevice_onCANChipStateChange);
                                        
                                        currentDevice.forceCANtraceToGoOffBusHandle -=
                                            new CANLib.ForceCANtraceToGoOffBus(this.GoOffBus);
                                    }// if (currentCan.isActive)
                                }// try
                                catch (CANLib.CANException ex)// This is thrown if there is an hardware problem.
                                {
                                    log.Error("Error halt", ex);

                                    //Mark devices as a broken ones.
                                    brokenCanDevices.Add(currentDevice);
                                }
                                catch (CANLib.CANHardwareException ex)
                                {
                                    log.Error("Error halt", ex);
                                    
                                    //Mark devices as a broken ones.
                                    brokenCanDevices.Add(currentDevice);
                                }
                                catch (NullReferenceException ex)
                                {
                                    log.Error("Error halt", ex);
                                }
                            }//foreach(TCanDevice currentCan in _CANDevicesList)

                            // Swapping happens while the lock is still held, so no other locker
                            // sees a half-updated list.
                            RemoveBrokenDevices(brokenCanDevices);
                            MainAppSetOffbus();
                        }// lock (_CANDevicesList)
    
                        // The reason for unlock before error message. 
                        // In blocing code only function calls that need those lock is allowed.
                        if (errorDevice != null)
                        {
                            ModernMessageBox.Show(this, errorDevice + " " + errorText, "Hardware error",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error,
                            MessageBoxDefaultButton.Button1,
                            (MessageBoxOptions) 0);
                        }
                    }// if (!_errorHaltRunned)
				}

        /// <summary>
		/// "Log>Settings..." menu hit event function. 
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void LogSettingsMenu_Click(object sender, EventArgs e)
		{
		    log.Debug("Log settings menu click");
		    
		    FileSettingsForm fileSettingsForm = new FileSettingsForm(this._config.log);
		    fileSettingsForm.StartPosition = FormStartPosition.CenterScreen;
		    
		    // show form (open)
			DialogResult result = fileSettingsForm.ShowDialog(this);

			// Only OK copies the chosen name into the writing name; Cancel keeps the current file.
			if (result == DialogResult.OK)
			{
				_config.log.ActualWritingFileName = _config.log.UserSelectedFileName;
			}
			
			// The menu and status bar are refreshed only when the log settings report IsOk;
			// otherwise the GUI keeps its previous state.
			if (_config.log.IsOk)
			{

			    if (fileSettingsForm.LoggingActive.CheckState == CheckState.Checked)
			    {
			    	ui_loggingEnabledMenuItem.Checked = true;
			    	LoggingToFile = true;
			    }
			    else
			    {
			    	ui_loggingEnabledMenuItem.Checked = false;
			    	LoggingToFile = false;
			    }
			    
			    //dosent change logginTo file menu, but shows status its going to be when clicked.
			    if (!_config.log.LoggingActive)
			    {
			        toolStripStatusLabelLoggingState.Text = "Disabled";
			        toolStripStatusLabelLoggingState.ForeColor = ModernColors.Red;
			        ui_loggingEnabledMenuItem.Enabled = false;
			    }
			    else
			    {
			        // The Logging menu's switch stays behind the licence check.
			        ui_loggingEnabledMenuItem.Enabled = CheckLicenseStatus();
			        if (ui_loggingEnabledMenuItem.Checked)
			        {
			            toolStripStatusLabelLoggingState.Text = "Active";
			            toolStripStatusLabelLoggingState.ForeColor = ModernColors.Green;
			        }
			        else
			        {
			            toolStripStatusLabelLoggingState.Text = "Disabled";
			            toolStripStatusLabelLoggingState.ForeColor = ModernColors.Red;
			        }
			    }
			}
			fileSettingsForm.Dispose();
		}

		/// <summary>
		/// Logging enable / disable control (toolstrip menu item: File->Logging)
		/// </summary>
		/// <remarks>
		/// Reset the logging stream if the mode change from ascii / RawText to XML or vice versa
		/// since there will be incompatibility with the file format with the mode
		/// </remarks>
		private void LogginToFilemenuItem_Click(object sender, EventArgs e)
		{
		    log.Debug("Log to file settings menu click");
		    try 
		    {
    			// This toggles the setting first, then mirrors it into the menu and status bar
    			// through LoggingToFile before the file is opened.
    			_config.log.LoggingActive = !_config.log.LoggingActive;
    			ToolStripMenuItem activeMenuItem = ((ToolStripMenuItem)sender);
    			this.LoggingToFile = _config.log.LoggingActive;   // update all logging menu GUIs first 
    			activeMenuItem.Checked = _config.log.LoggingActive;
    			// The file is opened here only when logging was just switched on and overwrite is
    			// off. Otherwise the handle is left as it is.
    			if (LoggingToFile && !_config.log.OverwriteFile) 
    			{
    			    // If this is the first time we log to this filename, then we should check if the filename exists and then
    			    // ask the user what we should do (add to the end of the file / overwrite the file)
    			    // ActualWritingFileName sets correct filename
    			    LoggingHelpFunctions.IncrementLogFileName(_config.log);
    				
					_config.log.Handle = LogWrapper.LogWrapper.CML_OpenFile((_config.log.ActualWritingFileName + "\0").ToCharArray(), 1,
						2);
					// A negative handle means the open failed. It is turned into
					// FileNotFoundException so the catch below reports it.
					if (_config.log.Handle < 0)
					{
					    throw new System.IO.FileNotFoundException("Error Creating file");
					}
		   		    _config.log.OverwriteFile = false;
    			}
		    }
		    catch (System.IO.FileNotFoundException FileNotFoundExceptionErrorMsg)
		    {
		    	log.Error("Log settings menu click", FileNotFoundExceptionErrorMsg);
		        ModernMessageBox.Show(this, FileNotFoundExceptionErrorMsg.ToString(), 
			                "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, 
			                MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.RtlReading);        
		    }
			return;
		}
		
		/// <summary>
		/// A FileNotFoundException is handled here by asking the user. Answering No throws
		/// CANException, which the go-on-bus caller must treat as a cancel.
		/// </summary>
		private void ActivateLogging()
		{		
			string genericMsg = "";
			string dialogText = "Error Opening File!";
			MessageBoxIcon icon = MessageBoxIcon.Error;
			
			try
			{
				// If this is the first time we log to this filename, then we should check if the filename exists and then
				// ask the user what we should do (add to the end of the file / overwrite the file)
				// ActualWritingFileName sets correct filename
                string nameOfLoggedFile = "";

				// Increment the file name
				LoggingHelpFunctions.IncrementLogFileName(_config.log);
				
				// Write header always.
				int logwritemode = 2;

							
				// The conflict check runs only in overwrite mode. The name of the last
				// LoadLogFileDevice in the list is the one compared.
				if (_config.log.OverwriteFile)
				{
				    foreach (IDevice device in _CANDevicesList)
				    {
				        if (device is LoadLogFileDevice)
				        {
				            nameOfLoggedFile = ((LoadLogFileDevice)device).LogFileName;
				        }
				    }
					if (_config.log.UserSelectedFileName == nameOfLoggedFile)
					{
					    dialogText = "File In Use";
					    genericMsg = "\n\nCANtrace cannot log to the file \""
					    	 + _config.log.UserSelectedFileName + "\" because it is being used by the Log Playback.";
					    icon = MessageBoxIcon.Warning;
					    // The handle is closed before the throw, so the caller is not left with a
					    // half-open log.
					    UnActivateLogging();
					    throw new System.IO.FileNotFoundException("Error Creating log file");
					}
				}
									
				
				// The file type codes are 1 for the text formats (.asc, .txt, .log and any unknown
				// extension), 2 for .csv and 3 for .blf.
				int LogFileType= 1;	// Define the default logging file type.
				// The extension is lower-cased first, so ".BLF" and ".blf" select the same type.
				string ext = System.IO.Path.GetExtension(_config.log.ActualWritingFileName).ToLowerInvariant();
							
				switch(ext)
				{
				    case ".asc":  
				        LogFileType = 1;
				        break;
				    case ".txt":
				        LogFileType = 1;
				   	    break;
				    case ".log":
				        LogFileType = 1;
				   	    break;
				    case ".blf":
				   	    LogFileType = 3;
				   	    // Compression adds 8 to the write mode: with the default of 2, a
				   	    // compressed .blf opens with mode 10.
				   	    if (_config.log.ApplyCompressionBLF)
				   	    	logwritemode += 8;
				   	    break;
				   	case ".csv":
				   	    LogFileType = 2;
				   	    break;
				   	default:
				        LogFileType	= 1;
				        break;
				}

				// The native call takes the name with its terminating NUL.
				_config.log.Handle = LogWrapper.LogWrapper.CML_OpenFile((_config.log.ActualWritingFileName + "\0").ToCharArray(), LogFileType, logwritemode);
				if (_config.log.Handle < 0)
				{
				    throw new System.IO.FileNotFoundException("Error Creating log file");
				}

			}
			catch (System.IO.FileNotFoundException FileNotFoundExceptionErrorMsg)
			{
				log.Error("Log settings menu click", FileNotFoundExceptionErrorMsg);
			    if (ModernMessageBox.Show(this, "Error Trying to create log file!" + genericMsg + "\n\nContinue Going on Bus without logging?", dialogText, MessageBoxButtons.YesNo, icon, 
			            MessageBoxDefaultButton.Button1,  (MessageBoxOptions) 0) == System.Windows.Forms.DialogResult.No)
			    {
			        // Stop going on bus
			        throw new CANException("Go On Bus Cancelled");
			    }
			}
		}
		
		private void UnActivateLogging()
		{
			LogWrapper.LogWrapper.CML_CloseFile(_config.log.Handle);    
			// -1 marks the handle as closed, which matches the negative-means-failed check after
			// CML_OpenFile.
			_config.log.Handle = -1;
		}
		
		/// <summary> 
		/// Open the database to XML translate / Bus Monitor form
		/// GIVE POINTER TO THE COMMON DB CLASS WHICH KEEPS UP HOW MANY FORMS ARE OPEN ETC..
		/// (REASON FOR THAT THIS SET DIALOG VISIBLE => DATABASE CLASS UPDATES THE FORM WITH NEW DATA.)
		/// </summary>
		/// <remarks>
		/// Added 4.9.2007 / J1939.
		/// </remarks>
		private void AssociateDatabaseForm()
		{
			DataBasesForm DataBasesDialog = new DataBasesForm(DataBasesManager.Instance.GetAvailableChannels(), DataBasesManager.Instance.GetDatabaseGridObjList() );
			
			if (DataBasesDialog.ShowDialog() == DialogResult.OK)
			{
    			DataBasesManager.Instance.LoadDatabases(DataBasesDialog.GetDBCList());
			}
		}
		
		private void HelpButton_Click(Object sender, System.EventArgs e)
		{
			showHelpForTab(SelectedDockedTab());
		}
		
		private void CloseAllOpenChannels()
		{
		    List<IDevice> brokenCanDevices = new List<IDevice>();
			foreach (IDevice can in _CANDevicesList)
			{
			    try
			    {
				    if (can.isActive)
				        can.Close();
				}
				catch (CANException)
				{
				    // Mark the device as a broken one
				    brokenCanDevices.Add(can); 
				}
				catch (CANHardwareException)
				{
				    // Mark the device as a broken one
				    brokenCanDevices.Add(can); 
				}
            }
            RemoveBrokenDevices(brokenCanDevices);        
		}
		
		
		/// <summary>
		/// Remove the broken CAN devices and delete the channel assign in the GUI.
		/// </summary>
		private void RemoveBrokenDevices(List<IDevice> brokenDevices)
		{
		    // The broken entry is replaced in place rather than removed, so the list keeps its
		    // length and every other device keeps its index. IndexOf replaces the first matching
		    // entry.
		    foreach(IDevice dev in brokenDevices)
		    {
		        _CANDevicesList[_CANDevicesList.IndexOf(dev)] = new UnAssignedDevice();
		    }
		}
        
        //***********************************************************************
        // Number Base
        //***********************************************************************
        public int NumberBase
		{
		    get
		    {
                return m_iNumberBase;
		    }
		    set
		    {
		        // Pass the value to all controls that needs it.
                ui_TraceListView.SetNumberBase(value);
		        ui_sendGridView.SetNumberBase(value);
		        ui_dataListView.SetNumberBase(value);
		        ui_graphCtrl.SetNumberBase(value);
				ui_statisticView.SetNumberBase(value);
                ui_canOpenNodeScanner.SetNumberBase(value);

		        // The click handlers are swapped so that only the button for the other base
		        // responds. Going to Dec hooks ChangeToHex and unhooks ChangeToDec, and Hex does
		        // the reverse.
		        if (value == 10)        // Dec
		        {
		            ui_buttonNumberBaseDec.Click -= new System.EventHandler(this.ChangeToDec);
		            ui_buttonnNumberBaseHex.Click += new System.EventHandler(this.ChangeToHex);

		            toolStripStatusLabelNumberFormatState.Text = "Dec";
		            toolStripStatusLabelNumberFormatState.ForeColor = ModernColors.Green;
                    
		            ui_buttonnNumberBaseHex.Enabled = true;
		            ui_buttonNumberBaseDec.Enabled = false;

		            ui_buttonNumberBaseDec.Checked = true;
		            ui_buttonnNumberBaseHex.Checked = false;
		            toolStripMainForm.Invalidate();
		        }// if (value == 10)        // Dec
		        else if (value == 16)   // Hex
		        {
                    ui_buttonnNumberBaseHex.Click -= new System.EventHandler(this.ChangeToHex);
		            ui_buttonNumberBaseDec.Click += new System.EventHandler(this.ChangeToDec);

		            toolStripStatusLabelNumberFormatState.Text = "Hex";
		            toolStripStatusLabelNumberFormatState.ForeColor = ModernColors.Blue;
                    
		            ui_buttonnNumberBaseHex.Enabled = false;
		            ui_buttonNumberBaseDec.Enabled = true;

		            ui_buttonnNumberBaseHex.Checked = true;
		            ui_buttonNumberBaseDec.Checked = false;
		            toolStripMainForm.Invalidate();
		        }// else if(value == 16)       // Hex
		        else
		        {
		            // This throws before m_iNumberBase is written, so the getter keeps returning
		            // the last valid base.
		            throw new ArgumentException("Bad validitionType!");
		        }// else
		        
		        // Write the new value
		        m_iNumberBase = value;
            }// set
        }// NumberBase

        void HexSelected()
        {
            NumberBase = 16;
        }
        
        void DecSelected()
        {
            NumberBase = 10;
        }

        //***********************************************************************
        // GoOnOffBus
        //***********************************************************************
		private void statusBar_PanelClick(object sender, System.Windows.Forms.StatusBarPanelClickEventArgs e)
		{
			switch( e.StatusBarPanel.Text.ToString() )
			{
				case "On Bus":
					break;

				case "Off Bus":
					break;

				default:
					break;
			}
		}
		
		///<summary>
		///Control that is used to manage show or hide logging window.
		///</summary>
		public bool LoggingToFile
		{
		    get
		    {
		        // The menu item may not exist yet during construction; that case reads as "not
		        // logging".
		        try
		        {
		            return ui_loggingEnabledMenuItem.Checked;
		        }
		        catch (NullReferenceException)
		        {
		            return false;
		        }
		    }
		    set
		    {
    		    // Without a valid licence logging to file stays off, whoever asks for it.
    		    if (value && !CheckLicenseStatus())
    		    {
    		        value = false;
    		    }
    		    if (value)
    		    {
					toolStripStatusLabelLoggingState.Text = "Active";
		            toolStripStatusLabelLoggingState.ForeColor = ModernColors.Green;
				}
				else
				{
					toolStripStatusLabelLoggingState.Text = "Disabled";
		            toolStripStatusLabelLoggingState.ForeColor = ModernColors.Red;
				}
    			ui_loggingEnabledMenuItem.Checked = value;
		    }
		}
		
		
		/// <summary>
		/// Read the parameters from the XML file and store internally to class variables.
		/// This function will check if project file is new or old. Old ones will not be opened anymore.
		/// 
		/// revision 1;  Original version at March-April 2009.
		/// 
		/// </summary>
		/// <param name="fileName"> Filename with path</param>
		/// <returns></returns>
		public bool OpenXmlFile(string fileName)
		{
		    // The result is false only for an unsupported version; XML and parser errors are
		    // rethrown to the caller.
		    bool ret = true;

		    XmlDocument doc = new XmlDocument();
		    // Earlier settings are cleared before the load, so nothing from the previous project
		    // survives if parsing fails part way.
		    _config.clearData();

		    try
		    {
		        doc.Load(fileName);

		        _config.ProcessLoadElements(doc.DocumentElement);
                
                // Check file version tag.
                if (_config._xmlInformation.CANTRACEPCVERSION.Contains("3.9") || _config._xmlInformation.CONFIGFILEVERSION == "1" || _config._xmlInformation.CONFIGFILEVERSION == "2" || _config._xmlInformation.CONFIGFILEVERSION == "3" || _config._xmlInformation.CONFIGFILEVERSION == "4" || _config._xmlInformation.CONFIGFILEVERSION == "5")
                {
                    // Console data..
                    UpdateProjectFileNameAndAppTitle(fileName);

                    _config = LoggingFilePathToAbsolute(_config);
                    _config = DBCLoggerFilePathToAbsolute(_config);
                    _config = LogFilePathToAbsolute(_config);
                    _config = AssociatedDatabasePathsToAbsolute(_config);

                    // Settings reach the GUI only after all paths are absolute.
                    CopySettingsFromParser(_config);

                    // Make copy of the created project, in case user saves or quits w/o saving.
                    MakeCopyOfTheActiveProject();
                }// Correct version found
                else
                {
                    // Inform user about error.
                    ModernMessageBox.Show("The project file you tried to open was created with a different version of CANtrace v."  + _config._xmlInformation.CANTRACEPCVERSION + "\n"+
                                           "and is not compatible with this version v." + CANtraceInfo.GetVersion() + "." +
                                           " CANtrace will start up with an empty project",
                      "Error Opening Project", MessageBoxButtons.OK, MessageBoxIcon.Information,
                    					   MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly); // Desktop only, so the box is not left behind other windows.
    
                    ret = false;
                }// Wrong file version
            }
            catch (System.Xml.XmlException PError)
            {
                ret = false;
                throw new XMLParserException(PError.Message, PError);
            }
            catch (XMLParserException)
            {
                ret = false;
                throw;
            }	

			return ret;
		}
		
		private cantrace_config AssociatedDatabasePathsToAbsolute(cantrace_config projectConfiguration)
		{
		    foreach (associate_database database in projectConfiguration._cantraceDatabase.associateDatabaseList)
		    {
		        database.DatabaseFilePath = Lormetro.Util.ConvertFilePath.FilePathToAbsolute(database.DatabaseFilePath, _projectFilePath);
		    }
		    return projectConfiguration;
		}
		
		private cantrace_config LogFilePathToAbsolute(cantrace_config projectConfiguration)
		{
		    //Check if Play log file
		    foreach (active_can_interface activeCanInterface in projectConfiguration._hardwareInterfases.activeCanInterfaseList)
		    {
		        if (activeCanInterface.VENDORNAME.Contains("Play log file") || activeCanInterface.VENDORNAME.Contains("LoggingFromFile"))
		        {
		            activeCanInterface.LOGFILENAME = Lormetro.Util.ConvertFilePath.FilePathToAbsolute(activeCanInterface.LOGFILENAME, _projectFilePath);
		            // Only the first play-log interface is converted; any later ones keep the path
		            // as stored.
		            return projectConfiguration;
		        }
		    }
		    return projectConfiguration;
		}
		
		private cantrace_config LoggingFilePathToAbsolute(cantrace_config projectConfiguration)
		{
		    _config.log.UserSelectedFileName = Lormetro.Util.ConvertFilePath.FilePathToAbsolute(_config.log.UserSelectedFileName, _projectFilePath);
		    return projectConfiguration;
		}
		
		private cantrace_config DBCLoggerFilePathToAbsolute(cantrace_config projectConfiguration)
		{
		    _config._DBCLogger.DESTINATIONDIRECTORY = Lormetro.Util.ConvertFilePath.FilePathToAbsolute(_config._DBCLogger.DESTINATIONDIRECTORY, _projectFilePath);
		    return projectConfiguration;
		}
		
		//***********************************************************************
		// OpenProj
		//***********************************************************************
		private void OpenProjMenuItem_Click(object sender, EventArgs e)
		{					
			OpenFileDialog _filedialog = new OpenFileDialog();

			_filedialog.RestoreDirectory = true;
			_filedialog.CheckFileExists = true;
			_filedialog.DefaultExt = "cantrace";
			_filedialog.RestoreDirectory = true;
			_filedialog.Filter = "CANtrace Project Files (*.cantrace)|*.cantrace|xml files (*.xml)|*.xml";

			bool OpenFlag = false;	
			// We don't check the the file has been opened already because we want the last configuration to come back if the program has been closed and reopened
			if ( !ActiveProjectWasChanged() )
			{
				OpenFlag = true;
			}
			else
			{	
				// Cancel leaves OpenFlag false, and a failed save also clears it, so the file
				// dialog is not shown in either case.
				DialogResult result = ModernMessageBox.Show("Should the active project be saved?", "Open Project",
					MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
				if (result == DialogResult.Cancel)
				{
					// the user does not want to overwrite the file
					OpenFlag = false;
				}
				if (result == DialogResult.No)
				{
					OpenFlag = true;
				}
				if (result == DialogResult.Yes )
				{
					OpenFlag = true;
					try
					{
						Save(sender, e);
						OpenFlag = !ActiveProjectWasChanged();
					}
					catch (Exception PError)
					{
					    OpenFlag = false;
						ModernMessageBox.Show(PError.ToString(), "Error",
						MessageBoxButtons.OK, MessageBoxIcon.Information,
						MessageBoxDefaultButton.Button1, (MessageBoxOptions) 0);
					}
				}
			}
                        
			if (OpenFlag && DialogResult.OK == _filedialog.ShowDialog(this) )
			{
				try
				{
				    // Open channels are closed before the new project replaces the device
				    // settings.
				    CloseAllOpenChannels();
				    ui_canOpenNodeScanner.ClearData();
					OpenXmlFile(_filedialog.FileName);	
				}
				catch (System.IO.FileNotFoundException PError)
				{
					ModernMessageBox.Show(PError.Message.ToString(), "Error",
            				MessageBoxButtons.OK, MessageBoxIcon.Information,
            				MessageBoxDefaultButton.Button1, (MessageBoxOptions) 0);
				}
				catch (Exception PError)
				{
					ModernMessageBox.Show(PError.Message.ToString(), "Error Opening Project",
            				MessageBoxButtons.OK, MessageBoxIcon.Error,
            				MessageBoxDefaultButton.Button1, (MessageBoxOptions) 0);
				}
			}

			return;
		}

		//***********************************************************************
		// SaveProj 
		//***********************************************************************
		private void SaveProjMenuItem_Click(object sender, EventArgs e)
		{
			Save(sender, e);
		}
		
		private void Save(object sender, EventArgs e)
		{
			// An empty project path means the project has never been saved, so the user is asked
			// for a file name.
			if (_projectFilePath.Length == 0)
			{
			    SaveAs(sender, e);
			}
			else
			{
			    if (SaveXmlFile(_projectFilePath))
			        ModernMessageBox.Show("Project is saved at "+_projectFilePath.ToString(), "Save Project",
			                              MessageBoxButtons.OK, MessageBoxIcon.Information, 
			                              MessageBoxDefaultButton.Button1, 
			                              (MessageBoxOptions) 0);
			}	
		}
		
		private void UpdateProjectFileNameAndAppTitle(string fileName)
		{
			try
			{
			    _projectFilePath = fileName;
			    // A registry failure is only reported; the title below is still updated.
			    Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"SOFTWARE\Example Vendor\CANtrace\ProjectFileName", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree).SetValue("ProjectFileName", _projectFilePath);
			}
			catch (Exception PError)
			{
                ModernMessageBox.Show(PError.ToString(), "Error saving project file name",
                    MessageBoxButtons.OK, MessageBoxIcon.Error,
                    MessageBoxDefaultButton.Button1, (MessageBoxOptions) 0);
			}
			
			if (_projectFilePath == string.Empty || _projectFilePath == null)
			{
				Text = "CANtrace by LORMETRO Technology - Untitled Project";
			}
			else
			{
				Text = "CANtrace by LORMETRO Technology - " + _projectFilePath;
			}
		}
		
		public bool SaveXmlFile(string fileName)
		{
		    bool ret = true;
		    XmlDocument doc = new XmlDocument();
			try
			{
			    // The project path is set first because the relative conversions below use it as
			    // their base.
			    UpdateProjectFileNameAndAppTitle(fileName);
			    // This clears and rebuilds the parser from the GUI, then the paths are made
			    // relative just before writing.
			    CopySettingsToParser(_config);
			    
			    _config = LoggingFilePathToRelative(_config);
			    _config = DBCLoggerFilePathToRelative(_config);
			    _config = LogFilePathToRelative(_config);
   			    _config = AssociatedDatabasePathsToRelative(_config);

				_config.ProcessSaveElements(fileName, out doc);				
				doc.Save(fileName);

				MakeCopyOfTheActiveProject();    
			}
			catch (Exception PError)
			{
			    // XML, null-reference, file and access errors are shown here. Other errors are
			    // rethrown to the callers.
			    ret = false;
			    // If serializationDataDefinition.txt deoesn exists... or other if is used nullreferenceexcpetion can also be the problem..
			    if (PError is System.Xml.XmlException || PError is System.NullReferenceException || PError is System.IO.IOException || PError is UnauthorizedAccessException)
			    {
			        ModernMessageBox.Show(PError.ToString(), "Error saving",
                              MessageBoxButtons.OK, MessageBoxIcon.Error,
                              MessageBoxDefaultButton.Button1, (MessageBoxOptions) 0);
			    }
			    else
			    {
			        throw;
			    }
			}// catch (Exception PError)
			
			return ret;
		}
		
		private cantrace_config AssociatedDatabasePathsToRelative(cantrace_config projectConfiguration)
		{
		    foreach (associate_database database in projectConfiguration._cantraceDatabase.associateDatabaseList)
		    {
		        database.DatabaseFilePath = Lormetro.Util.ConvertFilePath.FilePathToRelative(database.DatabaseFilePath, _projectFilePath);
		    }
		    return projectConfiguration;
		}
		
		private cantrace_config LogFilePathToRelative(cantrace_config projectConfiguration)
		{
		    //Check if Play log file
		    foreach (active_can_interface activeCanInterface in projectConfiguration._hardwareInterfases.activeCanInterfaseList)
		    {
		        if (activeCanInterface.VENDORNAME.Contains("Play log file") || activeCanInterface.VENDORNAME.Contains("LoggingFromFile"))
		        {
		            activeCanInterface.LOGFILENAME = Lormetro.Util.ConvertFilePath.FilePathToRelative(activeCanInterface.LOGFILENAME, _projectFilePath);
		            return projectConfiguration;
		        }
		    }
		    return projectConfiguration;
		}
		
		private cantrace_config LoggingFilePathToRelative(cantrace_config projectConfiguration)
		{
		    // Note that this writes LOGGINGFILEPATH, taken from UserSelectedFileName, instead of
		    // converting UserSelectedFileName itself.
		    _config.log.LOGGINGFILEPATH = Lormetro.Util.ConvertFilePath.FilePathToRelative(_config.log.UserSelectedFileName, _projectFilePath);
		    return projectConfiguration;
		}
		
		private cantrace_config DBCLoggerFilePathToRelative(cantrace_config projectConfiguration)
		{
		    _config._DBCLogger.DESTINATIONDIRECTORY = Lormetro.Util.ConvertFilePath.FilePathToRelative(_config._DBCLogger.DESTINATIONDIRECTORY, _projectFilePath);
		    return projectConfiguration;
		}
		
		//***********************************************************************
		// SaveProjAs 
		//***********************************************************************
		//This function was added because of the sender in the function call
		private void SaveProjAsMenuItem_Click(object sender, EventArgs e)
		{
			SaveAs(sender, e);
		}

		private void SaveAs(object sender, EventArgs e)
		{					
			SaveFileDialog filedialog = new SaveFileDialog();

			filedialog.RestoreDirectory = true;

			filedialog.CreatePrompt = true;

			filedialog.DefaultExt = "cantrace";
			filedialog.RestoreDirectory = true;
			filedialog.Filter = "CANtrace Project Files (*.cantrace)|*.cantrace|xml files (*.xml)|*.xml";

			filedialog.CreatePrompt = false;
			if (DialogResult.OK == filedialog.ShowDialog(this) )
			{
				SaveXmlFile(filedialog.FileName);
			}

			return ;
		}

		
		//***********************************************************************
		// CopySettingsToParser
		//***********************************************************************
		private void CopySettingsToParser(cantrace_config xmlParser)
		{
		    log.Debug("CopySettingsToParser");

		    xmlParser.clearData();		            
		    
		    xmlParser._hardwareInterfases.SOFTWARECHANNELCOUNT = _CANDevicesList.Count;
		    
		    // update data
		    ui_tabMenuItem_Popup(ui_viewMenu, null);
		    
		    xmlParser._showTabs.TRACETAB = ui_traceTabMenuItem.Checked;
		    xmlParser._showTabs.STATISTICTAB = ui_statisticsTabMenuItem.Checked;
		    xmlParser._showTabs.SENDTAB = ui_sendTabMenuItem.Checked;
		    xmlParser._showTabs.GRAPHTAB = ui_graphTabMenuItem.Checked;
		    xmlParser._showTabs.DATATAB = ui_dataTabMenuItem.Checked;
		    xmlParser._showTabs.CANOPENNODESCANNER = ui_canOpenNodeScannerTabMenuItem.Checked;
		    xmlParser._showTabs.SCRIPTINGTAB = ui_scriptingTabMenuItem.Checked;
		    
		    SaveTabLayout(xmlParser);
		    
		    SaveDeviceSettings(xmlParser);
		    SaveDbcLoggerSettings(xmlParser);

			foreach(TabPage tp in _tabPageOrder)
			{
				foreach (Control ctrl in tp.Controls)
				{
					if (ctrl is CanCommon.ICANDataGUIInterface)
					{
						((CanCommon.ICANDataGUIInterface)ctrl).GetControlConfigurationToSave(ref xmlParser);
					}
                    
                    if (ctrl.Name.Equals("ScriptTextBox"))
                    {
                        string[] scriptLines = ((TextBox)ctrl).Lines;
                        // Script lines are joined with "\n" only, whatever line endings the text
                        // box used.
                        string script = String.Join("\n", scriptLines);
                        xmlParser._scriptingTabConfig.Script = script;
                    }
                    
				}// foreach

			}// foreach
		    
            SaveDatabases(xmlParser);
		    
		    // Save the revision numbers etc..
		    xmlParser._xmlInformation.CANTRACEPCVERSION = CANtraceInfo.GetVersion();
		    // This value must stay in the version list that OpenXmlFile accepts, or saved projects
		    // will not reopen.
		    xmlParser._xmlInformation.CONFIGFILEVERSION = "5";	// Version 5, changed all absolute filepaths to relative paths.
		    xmlParser._xmlInformation.LASTDAYEDITED = System.DateTime.Now.ToString();
		    xmlParser._xmlInformation.XMLREVISION = "XMLrevision";
		    xmlParser._generalSettings.PAUSEBUFFERSIZE = _pauseMaxLength;
		}

		private void SaveDbcLoggerSettings(cantrace_config xmlConfig)
		{
		    xmlConfig._DBCLogger.DESTINATIONDIRECTORY = _dbcMessageLogger.DestinationDirectory ?? string.Empty; // none chosen yet
		    xmlConfig._DBCLogger.ISACTIVATED = _dbcMessageLogger.IsActivated;
		    xmlConfig._DBCLogger.ISLOGGINGALLKNOWNMESSAGES = _dbcMessageLogger.IsLoggingAllKnownMessages;
		}
		
        [CLSCompliant(false)]
        public static void SaveDatabases(cantrace_config xmlConfig)
		{
            for (int i = 0; i < DataBasesManager.Instance.DataBaseListGetCount(); i++)
			{
				CanCommon.Database associatedDatabase = DataBasesManager.Instance.DataBaseGetItem(i);
			    associate_database currentDatabase = new associate_database();
			    currentDatabase.DatabaseFilePath = associatedDatabase.DatabaseFilename;
				currentDatabase.NAME = associatedDatabase.DatabaseName;
				currentDatabase.ASSIGNEDCHANNEL = associatedDatabase.SoftwareChannel;
				xmlConfig._cantraceDatabase.associateDatabaseList.Add(currentDatabase);
			}
		}
		
		private void SaveDeviceSettings(cantrace_config xmlConfig)
		{
		        foreach (IDevice dev in _CANDevicesList)
		        {		            
		            // Devices with a null Name are skipped, so SOFTWARECHANNELCOUNT can be larger
		            // than the number of interfaces written.
		            if (dev.Name != null)// We dont want to throw null devices on file :)
		            {		            

                        active_can_interface _aCIDef = new active_can_interface();

                        _aCIDef.SILENT = dev.isSilent;
                        _aCIDef.CANFDACTIVE = dev.isCanFd;
                        if (!dev.isCanFd)
                        {
                            _aCIDef.CANBUSSPEED = (int)dev.Bitrate;
                            _aCIDef.SAMPLINGPOINT = dev.SamplePoint;
                        }
                        else
                        {
                            _aCIDef.CANBUSSPEED = (int)dev.CanFdNominalBitrate;
                            // The data bitrate is cast to int and then multiplied by 1000000. For
                            // example, 2 becomes 2000000 and 5 becomes 5000000.
                            _aCIDef.CANFDBUSSPEED = (int)dev.CanFdDataBitrate * 1000000;
                            _aCIDef.SAMPLINGPOINT = dev.SamplePointFdNominal;
                            _aCIDef.SAMPLINGPOINTFD = dev.SamplePointFdData;
                        }
                        _aCIDef.CHANNELACTIVE = dev.isActive;
                        _aCIDef.SERIALNUMBER = dev.SerialNumber;
                        _aCIDef.INSTANCENAME = dev.Name;
                        
                        if (dev is CastorUSBDevice)
                        {
                            _aCIDef.VENDORNAME = "Castor";
                        }
                        else if (dev is PeakDevice)
                        {
                            _aCIDef.VENDORNAME = "Peak";
                        }
                        else if(dev is VectorDevice)
                        {
                            _aCIDef.VENDORNAME = "Vector";
                        }
                        else if (dev is CKvaserDevice)
                        {
                            _aCIDef.VENDORNAME = "Kvaser";
                        }
                        else if (dev is SoftingDevice)
                        {
                            _aCIDef.VENDORNAME = "Softing";
                        }
                        else if (dev is KomodoDevice)
                        {
                            _aCIDef.VENDORNAME = "Komodo";
                        }
                        else if (dev is LoadLogFileDevice)
                        {
                            _aCIDef.LOGFILENAME = ((LoadLogFileDevice)dev).LogFileName;
                            _aCIDef.REALTIMELOGPLAYBACK = ((LoadLogFileDevice)dev).RealTimeLogPlayBack;
                            _aCIDef.LOOPPLAYBACK = ((LoadLogFileDevice)dev).LoopPlayback;
                            _aCIDef.PLAYBACKCHANNEL = ((LoadLogFileDevice)dev).PlaybackChannel;
                            // The path conversions find playback interfaces by this exact text, so
                            // it must not change.
                            _aCIDef.VENDORNAME = "Play log file";
                        }
                        else if (dev is UnAssignedDevice)
                        {
                            _aCIDef.VENDORNAME = "UnAssigned";
                        }
                        xmlConfig._hardwareInterfases.activeCanInterfaseList.Add(_aCIDef);
                    }
                }
		 }
   }
}
