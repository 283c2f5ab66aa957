/*
 * Lists configured CAN database signals one per row, with each signal's latest physical value, raw
 * value and channel, and paints the rows into an off-screen buffer in OnPaint. Signals come either
 * from the configuration dialog or from a loaded XML configuration. The dialog reads copies of the
 * list through delegates and writes back an edited list. _UpdateSignalView then rebuilds the row
 * items in the shared view-list buffer from _SignalArrayList. SendCANFrame matches each received
 * frame to rows by translated identifier, channel and multiplexor value, and a watcher thread
 * started on going on-bus marks rows whose validity time has passed; both paths, and painting,
 * lock the buffer. The chosen font size is kept under a current-user registry key.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;
using ConfigurationXMLParser;
using CanCommon;
using CANLib;
using JALVAVEL.Windows;
using System.Linq;
using NSDataPresenter;
using J1939;
using CANopenLibrary;
using DBCReader;
using System.Xml.XPath;

namespace GUILib.NSDataListView
{
    public partial class DataListView : ViewList.ViewListControl, CanCommon.ICANDataGUIInterface
    {

        public event NewCanMsgDelegate NewCanFrameToSendEvent;
        public event RequireChipStateDelegate RequireChipStateEvent;
        /// <summary>
        /// Raised by _dataConfForm_CopySignalsEvent with the list that the signal dialog asks to be
        /// copied to other views.
        /// </summary>
        public event CopySignalsDelegate NewCopySignalsEvent;
        /// <summary>
        /// Raised by SelectLargeFont, which also serves the toolbar path ChangeToLargeFont;
        /// FontChangedToNormal is raised the same way from SelectNormalFont.
        /// </summary>
        public event EventHandler FontChangedToLarge;
        public event EventHandler FontChangedToNormal;

        /// <summary>
        /// One dialog is kept for the control's lifetime. SetDelegetesAndEvents wires it so that it
        /// reaches _SignalArrayList only through delegates and never holds the list itself.
        /// </summary>
        private CanCommon.SignalConfigurationView _signalConfigurationView = new CanCommon.SignalConfigurationView(CanCommon.SignalConfigurationView.SourceView.DataView);
        /// <summary>
        /// Master list of configured signals. The row items in _viewListBuffer are built from it by
        /// _UpdateSignalView, so edits to this list do not show on screen until that method runs.
        /// </summary>
        private List<DBCSignal> _SignalArrayList = new List<DBCSignal>();

        private string ControlName = "data";

        /// <summary>
        /// Top-level "&amp;Data" menu handed to the host by GetContextMenu; SetMenuItemVisible
        /// shows or hides it.
        /// </summary>
        private MenuItem _dataListMenu;

        /// <summary>
        /// Sub-key under HKEY_CURRENT_USER that holds the size setting. The constructor reads it,
        /// and UpdateFontSize writes it.
        /// </summary>
        private string _GuiSizeRegistryPath = @"SOFTWARE\" + "RenneRa" + @"\" + "CANtrace" + @"\";
        private string _GuiSizeRegistryKey = "GuiSize";
        /// <summary>
        /// Either "Normal" or "Large". Any other value read from the registry is replaced by
        /// "Normal" in memory.
        /// </summary>
        private string _guiSize = "Normal";

        /// <summary>
        /// Counts rows added through AddLine; _UpdateSignalView resets it to zero before
        /// rebuilding.
        /// </summary>
        private int signalCount = 0;

        /// <summary>
        /// A new thread running LifeTimeWatchThread is created on every on-bus transition.
        /// </summary>
        private Thread _lifeTimeThread;
        private DBCSignal _msgSignal;
        private bool _onBus = false;

        /// <summary>
        /// While true, GetPrintableData blanks the value columns. OnPaint resets it after every
        /// paint, so a clear lasts for one painting pass.
        /// </summary>
        bool isclearMessages = false;
        string[] _availableChannels;
        /// <summary>
        /// Loop flag for LifeTimeWatchThread. Once KillAllSendingThreads clears it, the thread
        /// exits after at most one more 100 ms sleep and expiry check.
        /// </summary>
        private bool _lifeTimeWatchThreadIsRunning;
        /// <summary>
        /// Translates identifiers in two places: database identifiers when rows are built, and
        /// incoming frame identifiers when they are matched in SendCANFrame.
        /// </summary>
        private J1939ProtocolLayer myJ1939ProtocolLayer = new J1939ProtocolLayer();

        public DataListView()
        {
            // Designer layout comes first, then the menus, then the dialog wiring, and last the
            // font settings read from the registry.
            InitializeComponent();

            MyInitialize();

            SetDelegetesAndEvents();

            _lifeTimeWatchThreadIsRunning = true;

            try
            {
                Microsoft.Win32.RegistryKey key;
                // The key is opened read-only here. If no key exists, a new one is created holding
                // "Normal".
                key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(_GuiSizeRegistryPath, Microsoft.Win32.RegistryKeyPermissionCheck.ReadSubTree);  //Open CANtrace sub-key
                if (key != null)    // Previously used CANtrace sub-key found.
                {
                    // A missing value converts to an empty string, which falls through to the
                    // Normal branch below.
                    _guiSize = Convert.ToString(key.GetValue(_GuiSizeRegistryKey));
                }
                else    // No previous CANtrace sub-key found.  CANtrace has not been previously run using this login.
                {
                    key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(_GuiSizeRegistryPath);  // Create new sub-key for CANTrace registry entries.
                    key.SetValue(_GuiSizeRegistryKey, "Normal");  // Add default GuiSize entry to registry.
                    _guiSize = "Normal";
                }
                if (_guiSize == "Normal")
                {
                    _fontSize = 10;
                    _lineSpacing = 6;
                }
                else if (_guiSize == "Large")
                {
                    _fontSize = 12;
                    _lineSpacing = 8;
                }
                else  // if GuiSize entry is something other than "Normal" or "Large", then use "NORMAL" and set entry.
                {
                    _fontSize = 10;
                    _lineSpacing = 6;
                    _guiSize = "Normal";
                }
                // font and _lineSpacing set the row pitch in OnPaint (font.Height + _lineSpacing).
                // For example, size 12 gives a spacing of 8.
                font = new Font("Segoe UI", _fontSize);
            }
            catch (Exception ex)
            {
                // Any registry failure is reported in a message box, and font is then not
                // replaced.
                MessageBox.Show(ex.ToString(), "Error saving Gui Size", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Connects the dialog to this control. The dialog pulls copies of the signal list and the
        /// channel names, and pushes back an edited list through UpdateSignalList.
        /// </summary>
        private void SetDelegetesAndEvents()
        {
            _signalConfigurationView.GetSignalListFromParent = new CanCommon.SignalConfigurationView.GetSignalListDelegate(this.GetSignalList);
            _signalConfigurationView.GetAvailableChannelsFromParent = new CanCommon.SignalConfigurationView.GetAvailableChannelsDelegate(this.GetAvailableChannels);
            _signalConfigurationView.UpdateParentSignalList = new CanCommon.SignalConfigurationView.UpdateParenSignalListDelegate(this.UpdateSignalList);
            _signalConfigurationView.CopySignalsEvent += new CopySignalsDataDelegate(this._dataConfForm_CopySignalsEvent);
        }

        private List<DBCSignal> GetSignalList()
        {
            //We need here to create a new List in which there are all the db signals that are coming from dbcsignallist.
            //this is due to do the fact that we seek an item by reference not by the value, so we must not to send a pointer!
            List<DBCSignal> SignalArrayList = new List<DBCSignal>();
            foreach (DBCSignal newsignal in _SignalArrayList)
            {
                SignalArrayList.Add(new DBCSignal(newsignal));
            }
            return SignalArrayList;
        }

        /// <summary>
        /// Keeps a new List holding the references passed by the dialog, then rebuilds every row.
        /// All displayed values are lost, because the recreated items start with FirstDataValue
        /// set.
        /// </summary>
        public void UpdateSignalList(List<DBCSignal> modifiedSignalList)
        {
            _SignalArrayList = new List<DBCSignal>(modifiedSignalList);
            _UpdateSignalView();
        }

        /// <summary>
        /// Returns the array last passed to SetAvailableChannels, or null if that has never been
        /// called.
        /// </summary>
        private string[] GetAvailableChannels()
        {
            return _availableChannels;
        }

        /// <summary>
        /// Received new data from Signal Database Dialog
        /// </summary>
        /// <param name="targetList">copy these data settings to list view items</param>
        private void _dataConfForm_CopySignalsEvent(List<DBCSignal> targetList)
        {
            NewCopySignalsEvent(this, targetList);
        }

        /// <summary>
        /// Builds the "&amp;Data" menu with Clear Values, Configure Signals... and a Font submenu
        /// holding Normal and Large. The context menu gets clones of the same three items.
        /// </summary>
        private void MyInitialize()
        {
            _SignalArrayList = new List<DBCSignal>();

            MenuItem clear = new MenuItem("Clear Values", new EventHandler(this.ClearValues));
            MenuItem configure = new MenuItem("Configure Signals...", new EventHandler(this.ConfigurateDatabase));

            _dataListMenu = new MenuItem("&Data");
            _dataListMenu.MenuItems.Add(clear);
            _dataListMenu.MenuItems.Add(configure);

            MenuItem fontSize = new MenuItem("Font");
            fontSize.Name = "fontsize";
            // Every time the Font submenu opens, its radio checks are refreshed from the current
            // font size.
            fontSize.Popup += new EventHandler(ui_fontSize_Popup);
            MenuItem normalFont = new MenuItem("Normal", new EventHandler(this.SelectNormalFont));
            normalFont.Name = "Normal";
            normalFont.RadioCheck = true;
            MenuItem largeFont = new MenuItem("Large", new EventHandler(this.SelectLargeFont));
            largeFont.Name = "Large";
            largeFont.RadioCheck = true;
            fontSize.MenuItems.Add(normalFont);
            fontSize.MenuItems.Add(largeFont);
            _dataListMenu.MenuItems.Add(fontSize);

            ContextMenu = new ContextMenu();
            this.ContextMenu.MenuItems.Add(clear.CloneMenu());
            this.ContextMenu.MenuItems.Add(configure.CloneMenu());
            this.ContextMenu.MenuItems.Add(fontSize.CloneMenu());
        }

        public void ConfigurateDatabase(Object sender, EventArgs e)
        {
            AddRemoveSignal();
        }

        /// <summary>
        /// Send signal list information as parameter to Signal Database Dialog
        /// </summary>
        public void AddRemoveSignal()
        {
            // A null list is replaced by an empty one, so the dialog's GetSignalList delegate
            // always has something to copy.
            if (_SignalArrayList == null)
            {
                _SignalArrayList = new List<DBCSignal>();
            }
            // The dialog is modal. Only an OK result rebuilds the rows.
            DialogResult ddr = _signalConfigurationView.ShowDialog(this);
            if ((ddr == DialogResult.OK) && _SignalArrayList != null)
            {
                _UpdateSignalView();
            }
            

            
        }


        #region Drawing Methods

        /// <summary>
        /// Returns printable information from message located in dataAt (displayed) order
        /// </summary>
        /// <param name="dataAt">message location in displayed order</param>
        /// <param name="numberBase">value to indicate is number 10- or 16-base</param>
        protected override string[] GetPrintableData(int dataAt, int numberBase)
        {
            // dataAt indexes the fixed view list. A null return ends OnPaint's drawing loop.
            // Columns follow the header order: 0 Name, 1 Physical value, 2 Raw value, 3 Channel.
            var signalItem = (CDataSignalItem)_viewListBuffer.GetFixedViewListItemAt(dataAt);

            if (signalItem == null || signalItem.ShortName == null)
            {
                return null;
            }

            string[] PrintData = new string[4];

            PrintData[0] = signalItem.ShortName;

            // Value columns are blank after a clear or before the first matching frame. Expired
            // rows show "--". Otherwise, rows with a nonzero ArriveTime show their formatted
            // values.
            if (isclearMessages || signalItem.FirstDataValue)
            {
                ClearPrintableData(PrintData);
            }
            else if (signalItem.isUndefined)
            {
                PrintData[1] = "--";
                PrintData[2] = "--";
                // The flag is reset so "--" appears for this draw only. The watcher sets it again
                // every 100 ms for as long as the value stays expired.
                signalItem.isUndefined = false;
            }
            else if (signalItem.ArriveTime != 0)
            {
                PrintData[1] = GetFormattedPhysicalValue(signalItem);
                PrintData[2] = GetFormattedRawValue(signalItem, numberBase);
            }
            // The channel column is always filled with the row's assigned channel number.
            PrintData[3] = (signalItem.DatabaseAssignChannel).ToString();

            if (!(PrintData.All((string.IsNullOrEmpty))))
            {
                return PrintData;
            }

            return null;

        }
        private void ClearPrintableData(string[] printableData)
        {
            printableData[1] = "";
            printableData[2] = "";
        }

        /// <summary>
        /// Switches the item to physical format and reads its text. If the text parses as a whole
        /// number that is a key in SignalValueDesc, only the description is returned, without a
        /// unit. For example, "3" with {3: "Active"} gives "Active", and "12.5" with unit "V" gives
        /// "12.5 V".
        /// </summary>
        private string GetFormattedPhysicalValue(CDataSignalItem data)
        {
            data.DisplayType = ValueFormats.Physical;
            string printableValue = data.GetPrintableValue();
            long l_ValueKey;
            string retVal = string.Empty;
            if (long.TryParse(printableValue, out l_ValueKey))
            {
                if (data.SignalValueDesc.ContainsKey(l_ValueKey))
                {
                    retVal += data.SignalValueDesc[l_ValueKey];
                    return retVal;
                }
            }

            printableValue += " " + data.strUnit;

            return printableValue;
        }

        /// <summary>
        /// Sets DisplayType on the shared item. Every numberBase other than 16 gives decimal text.
        /// </summary>
        private string GetFormattedRawValue(CDataSignalItem data, int numberBase)
        {
            if (numberBase == 16)
            {
                data.DisplayType = ValueFormats.RawHEX;
            }
            else
            {
                data.DisplayType = ValueFormats.RawDecimal;
            }

            string printableValue = data.GetPrintableValue();

            if (numberBase == 16)
            {
                // Hex digit count is the bit length rounded up to whole nibbles. A 10-bit signal
                // gives (10+3)/4 = 3 digits, so 0x1A prints as "0x01A".
                int value_length = (data.iLength + 0x3) / 4; ;
                // The printable value is already hex text here because DisplayType was set to
                // RawHEX above. It is parsed back so it can be re-padded to value_length
                // digits.
                ulong dataValue = Convert.ToUInt64(printableValue, 16);
                printableValue = String.Format("0x{0:X" + value_length + "}", dataValue);
            }

            return printableValue;
        }


        #endregion


        /// <summary>
        /// Scans every row while holding the buffer lock. A row takes the frame only when three
        /// things hold. Its identifier must equal either J1939 translation of the frame identifier.
        /// Its channel must equal the frame's software channel, or be -1 for any channel. For
        /// multiplexed signals, the multiplexor value decoded from the frame must also match. A
        /// matching row stores the arrive time and data and clears FirstDataValue.
        /// </summary>
        public void SendCANFrame(CanMessageData newMsg)
        {
            CDataSignalItem signalItem;
            NSDataPresenter.DataPresenterPhysical _dataPresentator = new NSDataPresenter.DataPresenterPhysical();
            try
            {
                lock (_viewListBuffer)
                {
                    for (int ViewItemIndex = 0; ViewItemIndex < _viewListBuffer.FixedViewListCount; ViewItemIndex++)
                    {
                        signalItem = (CDataSignalItem)_viewListBuffer.GetFixedViewListItemAt(ViewItemIndex);

                        // Rows assigned channel -2 never receive frames.
                        if (signalItem.DatabaseAssignChannel == -2)
                        {
                            continue;
                        }
                        // Set as soon as any row other than a -2 row is examined, before
                        // identifier matching, so it is set for every frame whenever such a row
                        // exists.
                        _viewListBuffer.NewMessage = true;
                        if (!(signalItem.canId_32bit == myJ1939ProtocolLayer.CanId_32_PrimaryDBCTranslation(newMsg.CanId_32bit) ||
                                signalItem.canId_32bit == myJ1939ProtocolLayer.CanId_32_SecondaryDBCTranslation(newMsg.CanId_32bit)))
                        {
                            continue;
                        }
                        if (!signalItem.isMultiplexed)
                        {
                            if (!(newMsg.SoftwareChannel == signalItem.DatabaseAssignChannel ||
                                    signalItem.DatabaseAssignChannel == -1))
                            {
                                continue;
                            }
                            signalItem.ArriveTime = newMsg.ArriveTime;
                            signalItem.FirstDataValue = false;
                            signalItem.SetNewData(newMsg.CanData);
                            continue;

                        }
                        // Decodes the row's multiplexor signal from this frame's bytes using
                        // invariant culture, and converts the result to an unsigned value for the
                        // comparison below.
                        var muxValue = Convert.ToUInt32(_dataPresentator.GetDataPresentated(signalItem.MultiplexorSignal, newMsg.CanData, CultureInfo.InvariantCulture));
                        if (!(signalItem.MultiplexorValue == muxValue &&
                                (newMsg.SoftwareChannel == signalItem.DatabaseAssignChannel || signalItem.DatabaseAssignChannel == -1)))
                        {
                            continue;
                        }
                        signalItem.ArriveTime = newMsg.ArriveTime;
                        signalItem.FirstDataValue = false;
                        signalItem.SetNewData(newMsg.CanData);

                    
                    }
                }
            }
            catch (KeyNotFoundException)
            {
            }

        }

        public void ClearValues(Object sender, EventArgs e)
        {
            ClearSignalValues();
        }

        /// <summary>
        /// Clears signal values on data grid
        /// </summary>
        private void ClearSignalValues()
        {
            // Only the display is blanked. The stored values stay on the items and show again on
            // the next paint after this one.
            isclearMessages = true;
            Invalidate();
        }

        void ui_fontSize_Popup(object sender, EventArgs e)
        {
            // Relies on Normal being the first item and Large the second, as added in
            // MyInitialize. Sizes other than 10 and 12 leave both unchecked.
            foreach (MenuItem item in ((MenuItem)sender).MenuItems)
            {
                item.Checked = false;
            }
            if (font.Size == 10)
            {
                ((MenuItem)sender).MenuItems[0].Checked = true;
            }
            else if (font.Size == 12)
            {
                ((MenuItem)sender).MenuItems[1].Checked = true;
            }

        }

        //Update the GUI size settings to the registry.
        private void UpdateFontSize()
        {
            // Writes the current _guiSize, creating the key if it is missing. Its only caller here
            // is GetControlConfigurationToSave, so a menu choice reaches the registry only when
            // the configuration is saved.
            try
            {
                Microsoft.Win32.RegistryKey key;
                key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(_GuiSizeRegistryPath, true);  //Open CANtrace sub-key
                if (key != null)    // Previously used CANtrace sub-key found.
                {
                    key.SetValue(_GuiSizeRegistryKey, _guiSize);

                }
                else    // No previous CANtrace sub-key found.  CANtrace has not been previously run using this login.
                {
                    key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(_GuiSizeRegistryPath);  // Create new sub-key for CANTrace registry entries.
                    key.SetValue(_GuiSizeRegistryKey, _guiSize);  // Add default GuiSize entry to registry.
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString(), "Error saving Gui Size", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        protected void SelectNormalFont(object sender, EventArgs e)
        {
            // SetPrintLength runs only after the new font and spacing are in place, then listeners
            // are told and the control repaints.
            _lineSpacing = 6;
            _fontSize = 10;
            _guiSize = "Normal";
            font = new Font("Segoe UI", _fontSize);
            SetPrintLength();
            OnFontChangedToNormal(EventArgs.Empty);
            Invalidate();
        }

        protected void SelectLargeFont(object sender, EventArgs e)
        {
            // Same sequence as SelectNormalFont, with spacing 8, size 12 and "Large".
            _lineSpacing = 8;
            _fontSize = 12;
            _guiSize = "Large";
            font = new Font("Segoe UI", _fontSize);
            SetPrintLength();
            OnFontChangedToLarge(EventArgs.Empty);
            Invalidate();
        }

        protected virtual void OnFontChangedToLarge(EventArgs e)
        {
            // The null check skips raising the event when no handler is attached.
            if (FontChangedToLarge != null)
                FontChangedToLarge(this, e);
        }

        protected virtual void OnFontChangedToNormal(EventArgs e)
        {
            if (FontChangedToNormal != null)
                FontChangedToNormal(this, e);
        }

        public int GetFontSize()
        {
            return _fontSize;
        }

        public void AddLine(CDataSignalItem inData)
        {
            // Flags the item as having no data yet, so its value columns stay blank until a
            // matching frame arrives. Rows are keyed for ordering by the item's Key.
            inData.FirstDataValue = true;

            IComparable sortOrder = new SignalNameKey(inData.Key);
            AddLine(sortOrder, inData, 1);
            signalCount++;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            // Drawing happens only when the double buffer is available. isclearMessages is still
            // reset at the end either way.
            SetScrollBarSize();

            if (memGraphics.CanDoubleBuffer())
            {
                // fill background
                memGraphics.g.FillRectangle(new SolidBrush(SystemColors.Window), e.ClipRectangle.X, e.ClipRectangle.Y,
                    e.ClipRectangle.Width, e.ClipRectangle.Height);

                // my background
                memGraphics.g.FillRectangle(new SolidBrush(SystemColors.Highlight), paintRectangle);

                // Is vertical scrolling needed ?
                if (vScrollBar1.Maximum > 0)
                {
                    // The vertical bar is shown whenever its Maximum is above zero, and hidden
                    // otherwise.
                    vScrollBar1.Visible = true;
                }
                else if (bUpdate && !FixedView || vScrollBar1.Maximum < 1)
                {
                    vScrollBar1.Visible = false;
                }
                else if (vScrollBar1.Maximum > 0)
                {
                    vScrollBar1.Visible = true;
                }




                // Adjust header horizontal position to match with scrollbar location
                header.Location = new Point(-hScrollBar1.Value, 0);
                // Rows start half a spacing below the header and are font.Height + _lineSpacing
                // apart. For example, a font height of 17 with spacing 6 puts rows 23 px apart,
                // the first one 3 px below the header.
                printRegion.Y = header.Bottom + _lineSpacing / 2;
                printRegion.Height = font.Height + _lineSpacing;
                printRegion.X = -hScrollBar1.Value;


                int messageIndex;

                // While live updating outside fixed view, the first row comes from the scrollbar
                // Maximum so the newest rows show. Otherwise it comes from the current scroll
                // Value.
                if (_bUpdate && !FixedView)
                {
                    messageIndex = _viewListBuffer.GetFirstRow(vScrollBar1.Maximum, _iPrintLength, FixedView);
                }
                else
                {
                    messageIndex = _viewListBuffer.GetFirstRow(vScrollBar1.Value, _iPrintLength, FixedView);
                }


                lock (_viewListBuffer)
                {
                    // Drawing stops after _iPrintLength rows, when GetNextRow returns -1, or when
                    // a row yields no printable data.
                    for (int i = 0; i < _iPrintLength && messageIndex != -1; i++)
                    {
                        string[] sPrintData = GetPrintableData(messageIndex, NumberFormat);

                        if (sPrintData == null)
                        {
                            break;
                        }
                        // One cell per header section, using that section's width. Text is inset 5
                        // px, does not wrap, and is trimmed with an ellipsis.
                        for (int index = 0; index < header.Sections.Count; index++)
                        {
                            printRegion.Width = header.Sections[index].Width;

                            RectangleF prRegion = printRegion;
                            StringFormat PrintFormat = new StringFormat();
                            PrintFormat.FormatFlags = StringFormatFlags.NoWrap;
                            PrintFormat.Trimming = StringTrimming.EllipsisCharacter;
                            prRegion.X += 5;
                            prRegion.Width -= 5;
                            memGraphics.g.DrawString(sPrintData[index], font, Brushes.Black, prRegion, PrintFormat);
                            // Grid lines run along the cell bottom and right edge, each drawn half
                            // a spacing above the row box and 2 px inside the right border.
                            memGraphics.g.DrawLine(Pens.LightGray, printRegion.Left, printRegion.Bottom - _lineSpacing / 2, printRegion.Right - 2, printRegion.Bottom - _lineSpacing / 2);
                            memGraphics.g.DrawLine(Pens.LightGray, printRegion.Right - 2, printRegion.Bottom - _lineSpacing / 2, printRegion.Right - 2, printRegion.Top - _lineSpacing / 2);
                            printRegion.X += header.Sections[index].Width;
                        }
                        printRegion.Y += font.Height + _lineSpacing;
                        // Each row restarts at the scrolled left edge so its columns line up under
                        // the shifted header.
                        printRegion.X = -hScrollBar1.Value;
                        // get next message index
                        messageIndex = _viewListBuffer.GetNextRow(messageIndex, FixedView);
                    }
                }

                if (drawRectangle != null)
                    memGraphics.g.DrawRectangles(Pens.Black, drawRectangle);

                // render results to be visible on screen
                memGraphics.Render(e.Graphics);
            }

            // Placed outside the drawing branch, so a pending clear is consumed even when nothing
            // was drawn.
            isclearMessages = false;

        }

        /// <summary>
        /// First clears row values and switches to fixed view, then builds one row per listed
        /// signal. Identifiers are stored in their primary translation, which SendCANFrame compares
        /// against both translations of the incoming identifier.
        /// </summary>
        private void _UpdateSignalView()
        {
            lock (_viewListBuffer)
            {
                ClearDataValues();
                FixedView = true;
            }
            lock (_viewListBuffer)
            {
                signalCount = 0;
                foreach (DBCSignal newSignal in _SignalArrayList)
                {
                    CDataSignalItem dLine = new CDataSignalItem(myJ1939ProtocolLayer.CanId_32_PrimaryDBCTranslation(newSignal.MessageCanIdentifier), 
                    newSignal.SignalFullName,
                    newSignal.SignalName,
                    newSignal.SignalShortName,
                    newSignal.iStartBit,
                    newSignal.iFormat,
                    newSignal.ValueFormat,
                    newSignal.iLength,
                    newSignal.strUnit,
                    newSignal.dFactor,
                    newSignal.dOffset,
                    newSignal.SoftwareChannel,
                    (DataTypes)newSignal.DataType,
                    newSignal.MultiplexorValue,
                    newSignal.isMultiplexed,
                    newSignal.dMinimum,
                    newSignal.dMaximum,
                    newSignal.SignalUniqueIdentifier, newSignal.DataValidityTime,
                    newSignal.MultiplexorSignal,
                    newSignal.SignalValueDesc,
                    newSignal.SourceNode);

                    AddLine(dLine);
                }
            }
        }

        /// <summary>
        /// Empties the signal list, then restores column widths only when the saved column count
        /// equals the header's section count. Each column is looked up by section type name plus
        /// text, the same key GetControlConfigurationToSave writes. A missing key stops the width
        /// restore for the remaining columns. Rows are not rebuilt here; they change on
        /// RefreshControlData or after the dialog.
        /// </summary>
        public void SetLoadedConfigurationToControl(ref ConfXMLFileDef.cantrace_config m_XMLConfigurations)
        {
            _SignalArrayList.Clear();

            try
            {
                if (this.header.Sections.Count == m_XMLConfigurations._dataTabConfig._headerColumnList.Count)
                {
                    for (int i = 0; i < this.header.Sections.Count; i++)
                    {
                        string headerName = this.header.Sections[i].GetType().ToString() + this.header.Sections[i].Text;
                        ConfXMLFileDef.HeaderColumn headerColumn;
                        headerColumn = m_XMLConfigurations._dataTabConfig._headerColumnList[headerName];

                        this.header.Sections[i].Width = headerColumn.COLUMNWIDTH;
                    }
                }

            }
            catch (KeyNotFoundException)
            {
            }
            catch (IndexOutOfRangeException)
            {
            }



            // Saved signals are rebuilt in their saved order and appended to the emptied list.
            foreach (ConfXMLFileDef.ConfiguredSignalXml tmpConfiguredSignalXml in m_XMLConfigurations._cantraceDatabase.signalsInUseList)
            {

                // Message and signal definitions are looked up again in the loaded databases by
                // identifier, channel and database name. Only the short name and validity time
                // come from the saved configuration; a signal they no longer hold keeps its saved names.
                CCanMessageObject msgInfo = DataBasesManager.Instance.GetMessageFromMessageList(Convert.ToUInt32(tmpConfiguredSignalXml.MessageCanIdentifier), Convert.ToInt32(tmpConfiguredSignalXml.DatabaseAssignedChannel), tmpConfiguredSignalXml.DatabaseName);

                CSignalObject signalInfo = DataBasesManager.Instance.GetSignal(tmpConfiguredSignalXml.DatabaseName, msgInfo.STRMESSAGE, Convert.ToUInt32(tmpConfiguredSignalXml.MessageCanIdentifier), Convert.ToInt32(tmpConfiguredSignalXml.DatabaseAssignedChannel), tmpConfiguredSignalXml.SignalName);
                _msgSignal = new DBCSignal(tmpConfiguredSignalXml.DatabaseName, tmpConfiguredSignalXml.DatabaseAssignedChannel, msgInfo, signalInfo, tmpConfiguredSignalXml);
                _msgSignal.SignalShortName = tmpConfiguredSignalXml.SignalShortName;
                _msgSignal.DataValidityTime = tmpConfiguredSignalXml.DataValidityTime;

                _SignalArrayList.Add(_msgSignal);
            }
        }

        /// <summary>
        /// Writes one width entry per header section, keyed the way SetLoadedConfigurationToControl
        /// reads it. It then writes one signal record per listed signal, stores the font size in
        /// the registry, and resets the dialog's legend selection to the first entry.
        /// </summary>
        public void GetControlConfigurationToSave(ref ConfXMLFileDef.cantrace_config m_XMLConfigurations)
        {
            for (int i = 0; i < this.header.Sections.Count; i++)
            {
                string headerName = this.header.Sections[i].GetType().ToString() + this.header.Sections[i].Text;
                int columnWidth = this.header.Sections[i].Width;

                m_XMLConfigurations._dataTabConfig._headerColumnList.Add(headerName, new ConfXMLFileDef.HeaderColumn(headerName, 0, columnWidth));
            }


            foreach (DBCSignal signalObject in _SignalArrayList)
            {
                ConfXMLFileDef.ConfiguredSignalXml tmpConfiguredSignalXml = new ConfXMLFileDef.ConfiguredSignalXml();

                tmpConfiguredSignalXml.SignalName = signalObject.SignalName;
                tmpConfiguredSignalXml.SignalFullName = signalObject.SignalFullName;
                tmpConfiguredSignalXml.SignalShortName = signalObject.SignalShortName;
                tmpConfiguredSignalXml.MessageName = signalObject.MessageName;
                tmpConfiguredSignalXml.DatabaseName = signalObject.DatabaseName;
                tmpConfiguredSignalXml.DatabaseAssignedChannel = signalObject.SoftwareChannel;
                // The stored identifier is the database identifier, not the translated one held on
                // the rows.
                tmpConfiguredSignalXml.MessageCanIdentifier = signalObject.MessageCanIdentifier;
                tmpConfiguredSignalXml.DataValidityTime = signalObject.DataValidityTime;

                m_XMLConfigurations._cantraceDatabase.signalsInUseList.Add(tmpConfiguredSignalXml);
            }

            UpdateFontSize();

            _signalConfigurationView.SelectedItemInLegend = 0;
        }



        /// <summary>
        /// Checks for expired values every 100 ms until _lifeTimeWatchThreadIsRunning is cleared.
        /// </summary>
        private void LifeTimeWatchThread()
        {
            while (_lifeTimeWatchThreadIsRunning)
            {
                Thread.Sleep(100);

                CheckForExpiredSignals();
            }
        }

        private void CheckForExpiredSignals()
        {
            // This loop runs on the watcher thread and takes the buffer lock.
            lock (_viewListBuffer)
            {
                for (int ViewItemIndex = 0; ViewItemIndex < _viewListBuffer.FixedViewListCount; ViewItemIndex++)
                {
                    CDataSignalItem signalItem = (CDataSignalItem)_viewListBuffer.GetFixedViewListItemAt(ViewItemIndex);
                    if (IsSignalValueExpired(signalItem.ArriveTime, signalItem.TimeToLive) == true)
                    {
                        // An expired row loses its data and is flagged so the next paint shows
                        // "--".
                        signalItem.ClearData();
                        signalItem.isUndefined = true;
                    }
                }
            }
            // Set on every watcher cycle, whether or not any row expired.
            _viewListBuffer.NewMessage = true;
        }

        /// <summary>
        /// A lifetime of zero means the value never expires. Otherwise ArriveTime is treated as an
        /// Environment.TickCount millisecond value. For example, an arrival at 5000 with a lifetime
        /// of 1000 expires once the tick count passes 6000.
        /// </summary>
        private bool IsSignalValueExpired(int ArriveTime, int LifeTime)
        {
            if (LifeTime == 0)
            {
                return false;
            }

            if (ArriveTime + LifeTime < Environment.TickCount)
            {
                return true;
            }

            return false;
        }

        public void KillAllSendingThreads()
        {
            // Only clears the loop flag; the method neither waits for the thread nor checks
            // whether it is running.
            _lifeTimeWatchThreadIsRunning = false;
        }

        private void _StartLifeTimeThread()
        {
            // The flag is set before Start, so the new loop does not exit at once after an earlier
            // stop.
            _lifeTimeWatchThreadIsRunning = true;
            _lifeTimeThread = new Thread(new ThreadStart(LifeTimeWatchThread));
            _lifeTimeThread.Name = "DataListView LifeTimeThread";
            _lifeTimeThread.Start();
        }

        public void SendCANBusStatistic(CanCommon.CanBusStatisticInfo CANBusStatisticInfo)
        {

        }

        #region ICANDataGUIInterface Members

        /// <summary>
        /// Get context menu for menu strip
        /// </summary>
        /// <returns>Context menu's menu item object</returns>
        public MenuItem GetContextMenu()
        {
            return _dataListMenu;
        }

        public void SetCtrlOnOffBusState(bool isOnBus)
        {
            // _bUpdate makes OnPaint follow the newest rows. Going on-bus blanks values for the
            // next paint and starts a watcher; going off-bus stops it.
            _bUpdate = isOnBus;
            _onBus = isOnBus;
            if (isOnBus)
            {
                isclearMessages = true;
                Invalidate();
                _StartLifeTimeThread();
            }
            else
            {
                KillAllSendingThreads();
            }
        }

        public void SetAvailableChannels(string[] availableChannels)
        {
            _availableChannels = availableChannels;
        }

        public void SetFDFormatindicator(bool[] setFDf)
        {

        }

        public void SetPause(bool isPaused)
        {

        }

        public bool IsContainingDBCSignalList()
        {
            // Returns true whenever the list exists, even when it is empty.
            if (this._SignalArrayList != null)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Signal list is not needed on attributes data page. 
        /// Inteface needs that method but useless in this derived component.
        /// </summary>
        /// <param name="signalList">dbc file</param>
        public void SetDBCSignalList(List<CanCommon.DBCSignal> signalList)
        {
        }

        /// <summary>
        /// Some old unused interface method
        /// </summary>
        /// <param name="getControlList"></param>
        public void SetControlListHandle(ControlListDelegate getControlList)
        {

        }

        public void SetMenuItemVisible(bool value)
        {
            _dataListMenu.Visible = value;
        }

        public string GetStatusBarInfo()
        {
            return "Refresh cycle is 250ms";
        }

        public void RefreshControlData()
        {
            _UpdateSignalView();

        }

        public void ClearData()
        {
            // Empties the signal list and both buffer lists, so no rows remain until signals are
            // configured again.
            _SignalArrayList.Clear();
            lock (_viewListBuffer)
            {
                _viewListBuffer.ClearFixedViewList();
                _viewListBuffer.ClearBuffer();
            }
            Invalidate();
        }

        public void SetNumberBase(int value)
        {
            // Passed to GetPrintableData as numberBase: 16 gives hex raw values, and anything else
            // gives decimal.
            NumberFormat = value;
            Invalidate();
        }

        public void SetCounter(StatisticCounter _statisticCounter)
        {
        }

        public List<DBCSignal> GetDBCSignalList()
        {
            // Returns the live list itself, not the element copies that GetSignalList makes for
            // the dialog.
            return this._SignalArrayList;
        }

        public string getName()
        {
            return ControlName;
        }
        public void OpenSignalConfigurationView()
        {
            // Unlike AddRemoveSignal, this opens the dialog with no owner and does not rebuild
            // rows on OK.
            _signalConfigurationView.ShowDialog();
        }

        public void ToolbarClearValues()
        {
            ClearValues(this, EventArgs.Empty);
        }

        public void ChangeToNormalFont()
        {
            SelectNormalFont(this, EventArgs.Empty);
        }

        public void ChangeToLargeFont()
        {
            SelectLargeFont(this, EventArgs.Empty);
        }
        #endregion
    }
}
