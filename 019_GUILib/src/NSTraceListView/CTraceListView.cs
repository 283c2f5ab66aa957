/*
 * A WinForms trace view that lists sent and received CAN frames, either as a scrolling log or as a
 * fixed view with one row per key, where messages defined in the database can be expanded into
 * decoded signal rows. SendCANFrame adds each frame to the shared _viewListBuffer under its lock,
 * after adding the message name, the multiplexor value, the kept expansion state and a repeat
 * count from DataBasesManager. OnPaint reads that buffer under the same lock, builds the row text
 * through GetPrintableData, and draws rows, plus/minus marks and signal lines into the double
 * buffer. Row and header clicks change expansion, highlighting and the sort key, which
 * updateSortedColumnList applies before each fixed-view paint. Menu items, sidekick methods and
 * saved configuration all drive the same view flags and the optional CANopen or J1939
 * interpretation.
 */
namespace GUILib.NSTraceListView
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Globalization;
    using System.Windows.Forms;
    using ListViewControl;
    using ViewList;
    using ConfXMLFileDef;
    using CANLib;
    using DBCReader;
    using J1939;
    using NSDataPresenter;
    using CanCommon;
    using GUILib.Properties;
    using CANopenLibrary;

    /// <summary>
    /// Summary description for CTraceListView.
    /// </summary>
    public class CTraceListView : ViewListControl, ICANDataGUIInterface
    {
        public event NewCanMsgDelegate NewCanFrameToSendEvent;
        public event CopySignalsDelegate NewCopySignalsEvent;
        public event RequireChipStateDelegate RequireChipStateEvent;

        /// <summary>
        /// Top-level "&amp;Trace" menu built in InitializeTraceMenu and returned by GetContextMenu;
        /// its items are the originals that the control's right-click menu is cloned from.
        /// </summary>
        private MenuItem _traceListMenu;
        /// <summary>
        /// Set by SetCtrlOnOffBusState; while it is true, popUp disables the Copy To Clipboard item
        /// in both menus.
        /// </summary>
        private bool _OnBus;
        /// <summary>
        /// Last mouse-down location, used by Form_MouseDown to find the clicked line.
        /// </summary>
        private Point _mousePoint;
        /// <summary>
        /// State of the "+"/"−" header section; header_SectionClick flips it and going on bus
        /// resets it to false.
        /// </summary>
        private bool _isAllExpanded;
        /// <summary>
        /// Decoder for the Interpretation cell; null means None. It is set only by the
        /// SelectInterPretation methods and ClearData, and its runtime type is what the menu radio
        /// marks, GetProtocolInterpretation and the saved configuration report.
        /// </summary>
        private IProtocolInterpretation _protocolInterpretation;

        /// <summary>
        /// Header columns; InitializeComponent adds them in display order, and header_SectionClick
        /// maps each section's text to a sort key type.
        /// </summary>
        private JALVAVEL.Windows.HeaderSection headerSectionId;
        private JALVAVEL.Windows.HeaderSection headerSectionChn;
        private JALVAVEL.Windows.HeaderSection headerSectionDlc;
        private JALVAVEL.Windows.HeaderSection headerSectionData;
        private JALVAVEL.Windows.HeaderSection headerSectionTime;
        private JALVAVEL.Windows.HeaderSection headerSectionCount;
        private JALVAVEL.Windows.HeaderSection headerSectionDirection;
        
        // Data selon protocols
        private DataPresenterPhysical _PhysicalDataPresenter;
        /// <summary>
        /// The physical presenter decodes signal values as invariant-culture strings and is also
        /// used to read multiplexor values; the symbolic presenter supplies value-table text, which
        /// is drawn only for signals that have signal values.
        /// </summary>
        private DataPresenterSymbolic _SymbolicDataPresenter;

        private JALVAVEL.Windows.HeaderSection headerSectionMessageName;
        private JALVAVEL.Windows.HeaderSection headerSection1;
        private JALVAVEL.Windows.HeaderSection headerSectionFlg;

        #region Events
        /// <summary>
        /// Raised after the interpretation changes, whether by menu, sidekick call or loaded
        /// configuration; LoadedNewControls is raised at the end of
        /// SetLoadedConfigurationToControl.
        /// </summary>
        public event EventHandler InterpretationChangedToNone;
        public event EventHandler InterpretationChangedToCANopen;
        public event EventHandler InterpretationChangedToJ1939;
        public event EventHandler LoadedNewControls;

        // init menu
        private void InitializeTraceMenu()
        {
            // The sort key starts as ID, the same reset that SetCtrlOnOffBusState applies when
            // going on bus.
            _key = new IdKey();
            this.BackColor = Color.White;
            this.ShowGrids = false;
            // Row clicks only take effect in fixed view; see Form_MouseDown.
            this.MouseDown += new MouseEventHandler(Form_MouseDown);

            MenuItem ui_miInterpretation;
            ui_miInterpretation = new MenuItem("Interpretation");
            ui_miInterpretation.Name = "Interpretation";

            // The radio marks are rebuilt from _protocolInterpretation each time the submenu
            // opens, so they follow changes made in code as well as by menu.
            ui_miInterpretation.Popup += new System.EventHandler(this.ui_miInterpretation_Popup);

            // Sub-items must stay in the order None, CANopen, J1939, because
            // ui_miInterpretation_Popup checks them by index 0, 1 and 2.
            MenuItem ui_miInterpretation_None;
            ui_miInterpretation_None = new MenuItem("None", new EventHandler(SelectInterPretationNone));
            ui_miInterpretation_None.Name = "None";
            ui_miInterpretation_None.RadioCheck = true;

            MenuItem ui_miInterpretation_CANopen;
            ui_miInterpretation_CANopen = new MenuItem("CANopen", new EventHandler(SelectInterPretationCANopen));
            ui_miInterpretation_CANopen.Name = "CANopen";
            ui_miInterpretation_CANopen.RadioCheck = true;

            MenuItem ui_miInterpretation_J1939;
            ui_miInterpretation_J1939 = new MenuItem("J1939", new EventHandler(SelectInterPretationJ1939));
            ui_miInterpretation_J1939.Name = "J1939";
            ui_miInterpretation_J1939.RadioCheck = true;

            ui_miInterpretation.MenuItems.Add(ui_miInterpretation_None);
            ui_miInterpretation.MenuItems.Add(ui_miInterpretation_CANopen);
            ui_miInterpretation.MenuItems.Add(ui_miInterpretation_J1939);

            // Item texts also act as identifiers: popUp finds items by exact Text, so renaming one
            // here needs the same change there.
            MenuItem[] miLv = new MenuItem[]{
                                      new MenuItem("Show Grids", new EventHandler(ShowGridsEh)),      
			                          new MenuItem("Fixed View", new EventHandler(this.FixedViewEh)), 
				                      new MenuItem("Delta Time", new EventHandler(this.DeltaTimeEh)), 
				                      new MenuItem("Clear Data", new EventHandler(this.ClearDataEh)),	
                                      new MenuItem("Copy To Clipboard", new EventHandler(this.CopyToClipBoardEh)),	
                                      new MenuItem("Show Colors", new EventHandler(this.ShowColorsEh)),	
                                      ui_miInterpretation		        
                                     };

            _traceListMenu = new MenuItem("&Trace");
            _traceListMenu.Popup += new EventHandler(_traceListMenu_Popup);
            _traceListMenu.MenuItems.AddRange(miLv);

            // The context menu gets clones of the same items so the menu bar and the right-click
            // menu offer the same commands; each menu refreshes its own check marks through popUp
            // when it opens.
            ContextMenu CM = new ContextMenu();
            CM.Popup += new EventHandler(contextMenu_Popup);
            foreach (var miLvContext in miLv)
            {
                CM.MenuItems.Add((MenuItem)miLvContext.CloneMenu());
            }
            this.ContextMenu = CM;
            // The presenters are created here, before InitializeComponent in the constructor, so
            // they exist before any frame or paint arrives.
            _PhysicalDataPresenter = new DataPresenterPhysical();
            _SymbolicDataPresenter = new DataPresenterSymbolic();

            this.ShowColor = true;
        }

        /// <summary>
        /// Brings check and enabled states in line with the view flags just before a menu opens.
        /// Items are matched by text. Delta Time is enabled only in fixed view because delta times
        /// are read from the fixed-view DeltaTimeList, and Copy To Clipboard is disabled while on
        /// bus. Items not named here, such as Clear Data and Interpretation, are left unchanged.
        /// </summary>
        private void popUp(Menu.MenuItemCollection menuItems)
        {
            foreach (MenuItem miLv in menuItems)
            {
                if (miLv == null)
                    continue;

                if (miLv.Text.Equals("Show Grids"))
                {
                    miLv.Checked = ShowGrids;
                    continue;
                }
                if (miLv.Text.Equals("Delta Time"))
                {
                    miLv.Enabled = FixedView;
                    miLv.Checked = DeltaTime;
                    continue;
                }
                if (miLv.Text.Equals("Fixed View"))
                {
                    miLv.Checked = FixedView;
                    continue;
                }
                if (miLv.Text.Equals("Show Colors"))
                {
                    miLv.Checked = ShowColor;
                    continue;
                }
                if (miLv.Text.Equals("Copy To Clipboard"))
                {
                    miLv.Enabled = _OnBus ? false : true;
                    continue;
                }
            }
        }

        /// <summary>
        /// Both popup handlers pass the opened menu's own items to popUp, so originals and clones
        /// are updated separately.
        /// </summary>
        private void contextMenu_Popup(object sender, EventArgs e)
        {
            ContextMenu CM = sender as ContextMenu;
            popUp(CM.MenuItems);
        }

        private void _traceListMenu_Popup(object sender, EventArgs e)
        {
            MenuItem CM = sender as MenuItem;
            popUp(CM.MenuItems);
        }

        /// <summary>
        /// All marks are cleared first and then exactly one is checked by index; a decoder of any
        /// other type leaves all three unchecked.
        /// </summary>
        private void ui_miInterpretation_Popup(object sender, EventArgs e)
        {
            foreach (MenuItem item in (sender as MenuItem).MenuItems)
            {
                item.Checked = false;
            }
            if (_protocolInterpretation == null)
            {
                ((MenuItem)sender).MenuItems[0].Checked = true;
            }
            else if (_protocolInterpretation is J1939Interpretation)
            {
                ((MenuItem)sender).MenuItems[2].Checked = true;
            }
            else if (_protocolInterpretation is CANopenInterpretation)
            {
                ((MenuItem)sender).MenuItems[1].Checked = true;
            }
        }
        #endregion

        #region Paint
        /// <summary>
        /// Number of text cells GetPrintableData fills per row: indices 0 to 9 hold ID, channel,
        /// flags, DLC, data, time, count, direction, name and interpretation.
        /// </summary>
        private int DataLineSize = 10;
        /// <summary>
        /// Sort direction for the fixed view; header_SectionClick toggles it when the same column
        /// is clicked twice and sets it back to ascending for a new column.
        /// </summary>
        private bool isAscending = true;
        /// <summary>
        /// Translucent fills: alpha 150 and 100 alternate on message rows, and alpha 15 fills the
        /// empty area below the last row.
        /// </summary>
        private Brush _Blue = new SolidBrush(Color.FromArgb(150, 186, 225, 255));
        private Brush _LightBlue = new SolidBrush(Color.FromArgb(100, 186, 225, 255));
        private Brush _BackgroundBlue = new SolidBrush(Color.FromArgb(15, 186, 225, 255));
        
        private Brush _skyBlue = new SolidBrush(Color.FromArgb(125, 52, 101, 164));
        /// <summary>
        /// The grey pair alternates on expanded signal rows; the opaque lemon chiffon below marks
        /// highlighted messages.
        /// </summary>
        private Brush _grey = new SolidBrush(Color.FromArgb(125, 211, 215, 207));
        private Brush _lightSkyBlue = new SolidBrush(Color.FromArgb(75, 52, 101, 164));
        private Brush _lightGrey = new SolidBrush(Color.FromArgb(75, 211, 215, 207));

        private Brush _lemonChiffon = new SolidBrush(Color.FromArgb(255, 255, 250, 205));
        /// <summary>
        /// Value returned by getName.
        /// </summary>
        private string ControlName = "trace";
        #endregion Paint
        #region CLASS_PUBLIC_METHODS

        /// <summary>
        /// InitializeTraceMenu runs first to set _key, the presenters and the menus;
        /// InitializeComponent then creates the header sections, which later code addresses by
        /// position.
        /// </summary>
        public CTraceListView()
        {
            InitializeTraceMenu();
            InitializeComponent();
        }

        /// <summary>
        /// Each selection replaces the decoder and raises its matching event. CANopen gets a new
        /// instance on every selection, while J1939 uses the instance returned by GetInstance.
        /// </summary>
        protected void SelectInterPretationCANopen(object sender, EventArgs e)
        {
            _protocolInterpretation = new CANopenInterpretation();
            OnInterpretationChangedToCANopen(EventArgs.Empty);
        }

        protected void SelectInterPretationJ1939(object sender, EventArgs e)
        {
            _protocolInterpretation = J1939Interpretation.GetInstance();
            OnInterpretationChangedToJ1939(EventArgs.Empty);
        }

        protected void SelectInterPretationNone(object sender, EventArgs e)
        {
            _protocolInterpretation = null;
            OnInterpretationChangedToNone(EventArgs.Empty);
        }

        /// <summary>
        /// Maps the decoder's runtime type to the name used in the UI; J1939 is tested before
        /// CANopen, and any other type falls through to "None".
        /// </summary>
        public string GetProtocolInterpretation()
        {
            if (_protocolInterpretation == null)
            {
                return "None";
            }
            else if (_protocolInterpretation is J1939Interpretation)
            {
                return "J1939";
            }
            else if (_protocolInterpretation is CANopenInterpretation)
            {
                return "CANopen";
            }
            return "None";
        }

        /// <summary>
        /// The order is fixed as FixedView, ShowGrids, DeltaTime, ShowColor; callers read the flags
        /// by position.
        /// </summary>
        public bool[] GetTraceViewControls()
        {
            bool[] result = new bool[]{this.FixedView,
                                        this.ShowGrids,
                                        this.DeltaTime,
                                        this.ShowColor};
            return result;
        }

        /// <summary>
        /// Adds one frame to the shared buffer, working on a new CanMessageData filled from inData
        /// through Copy, with TXRX set explicitly. The frame is enriched from the message database
        /// and passed to AddLine together with its repeat count. An ArgumentOutOfRangeException
        /// raised anywhere in this path drops the frame without notice.
        /// </summary>
        public void SendCANFrame(CanMessageData inData)

        {
            try
            {
                CanMessageData can_data = new CanMessageData();
                can_data.Copy(inData);
                can_data.TXRX = inData.TXRX;

                // The count starts at 1 for a key that has not been seen before.
                int count = 1;
                IdKey key = new IdKey(can_data.isErrorFrame, can_data.CanId_32bit, can_data.SoftwareChannel, count, can_data.IsTx);

                // OnPaint, header_SectionClick and updateSortedColumnList take this same lock, so
                // a paint never sees a frame that is only partly added.
                lock (_viewListBuffer)
                {
                    // This is reset here and set to true only for a known message that has
                    // signals, so frames not in the database and error frames get no expand mark.
                    can_data.isDefinedInDataBase = false;

                    CCanMessageObject curmessage = CanCommon.DataBasesManager.Instance.GetMessageFromMessageList(inData.CanId_32bit, inData.SoftwareChannel);
                    if (curmessage != null)
                    {
                        CanMessageData newcan_data;

                        // Only the first multiplexor signal counts. Its decoded value becomes
                        // MUX_VALUE on the key, so frames with one ID but different multiplexor
                        // values look up different fixed-view entries. The presenter's string must
                        // parse as an unsigned integer for Convert.ToUInt32.
                        foreach (CSignalObject curSignalObj in curmessage.SIGNALOBJLIST)
                        {
                            if (curSignalObj.isMultiPlextor)
                            {
                                string MUX = _PhysicalDataPresenter.GetDataPresentated(curSignalObj, can_data.CanData, CultureInfo.InvariantCulture);
                                key.MUX_VALUE = Convert.ToUInt32(MUX);
                                break;
                            }
                        }
                        

                        // When the key already has a fixed-view entry, its expanded state and its
                        // Lower/Upper row positions are carried onto the new frame, so an expanded
                        // message stays open as newer frames replace it.
                        newcan_data = (CanMessageData)_viewListBuffer.GetFixedViewObject((IComparable)key);
                        if (newcan_data != null)
                        {
                            can_data.isExpanded = newcan_data.isExpanded;
                            can_data.Lower = newcan_data.Lower;
                            can_data.Upper = newcan_data.Upper;
                        }

                        if (curmessage.getSignalCount() > 0 && !(can_data.isErrorFrame))
                        {
                            // Updated to Defined.
                            can_data.isDefinedInDataBase = true;
                        }

                        // The message name is filled in for every frame found in the database,
                        // including error frames and messages without signals.
                        can_data.MessageName = curmessage.STRMESSAGE;
                    }

                    // For a key already in the fixed view, the stored key's COUNT is raised in
                    // place and passed on. For example, a fifth frame of the same key finds COUNT
                    // 4, raises it to 5 and adds the line with count 5.
                    IdKey communicationKey = (IdKey)_viewListBuffer.GetMessageKeyInFixedViewList((IComparable)key);
                    if (communicationKey != null)
                    {
                        communicationKey.COUNT++;
                        count = communicationKey.COUNT;
                    }
                    AddLine((IComparable)key, can_data, count);
                }
            }
            catch (ArgumentOutOfRangeException e)
            {
                // NOP
            }
        }

        #endregion

        #region CLASS_MEMBERS

        /// <summary>
        /// Left clicks in fixed view toggle expansion of the clicked message and update
        /// highlighting; other buttons, and the scrolling view, only record the mouse point.
        /// </summary>
        private void Form_MouseDown(object sender, MouseEventArgs e)
        {
            _mousePoint = e.Location;
            if (e.Button == MouseButtons.Left && FixedView)
            {
                // GetItemAtPoint gives the line under the cursor, which is then looked up in the
                // fixed-view list.
                int lineNr = GetItemAtPoint(_mousePoint);
                CanMessageData canMessgeData = _viewListBuffer.GetCANMessageFromFixedView(lineNr);
                _viewListBuffer.SetCollapsedOrExpanded(canMessgeData);
                // bring vscrollbar value to expectation.
                if (!canMessgeData.isExpanded && vScrollBar1.Maximum <= canMessgeData.Lower - _iPrintLength)
                {
                    // After a collapse near the end, the scroll value is pulled back by the row
                    // span the message had. Example: Maximum 50, Lower 80, Upper 70 and
                    // _iPrintLength 20 give 50 <= 60, so Value becomes Max(50 − 10, 0) = 40.
                    vScrollBar1.Value = Math.Max(vScrollBar1.Maximum - (canMessgeData.Lower - canMessgeData.Upper), 0);
                }
                // With Ctrl held, the current highlight list is kept; otherwise it is replaced by
                // an empty list before SetHighlightedOrNot runs on the clicked message.
                if ((ModifierKeys & Keys.Control) == Keys.Control)
                {
                    _viewListBuffer.SetHighlightedOrNot(canMessgeData);
                }
                else
                {
                    _viewListBuffer.HighlightedList = new List<uint>();
                    _viewListBuffer.SetHighlightedOrNot(canMessgeData);
                }
                // Repaints so the new expansion and highlight show at once.
                Invalidate();
            }
        }

        /// <summary>
        /// Builds the text cells for one row, or returns null when the buffer has no data at that
        /// position. The cell indices follow DataLineSize. Error and remote frames show a label in
        /// the data cell instead of bytes.
        /// </summary>
        protected override string[] GetPrintableData(int dataAt, int numberBase)
        {
            if (_viewListBuffer.GetDataAt(dataAt, FixedView) != null)
            {
                var inData = (CanMessageData)_viewListBuffer.GetDataAt(dataAt, FixedView);
                // number format
                NumberFormatInfo format = new CultureInfo("en-US", false).NumberFormat;
                format.NumberDecimalDigits = 4;
                string[] sStrArray = new string[DataLineSize];
                string Data;

                if (inData.isErrorFrame)
                {
                    sStrArray[4] = "Error Frame";
                }
                else if (inData.isRemoteFrame)
                {
                    sStrArray[4] = "Remote Frame";
                }
                else
                {
                    // Each byte is padded to a fixed width so the columns line up: base 16 pads to
                    // two digits (10 gives "0A"), and base 10 pads to three (7 gives "007", 42
                    // gives "042"). Each byte is followed by a space.
                    for (int i = 0; i < inData.Dlc; i++)
                    {
                        Data = Convert.ToString(inData.CanData[i], numberBase);
                        if (numberBase == 16)
                        {
                            if (Data.Length < 2)
                                Data = '0' + Data;
                        }
                        else if (numberBase == 10)
                        {
                            if (Data.Length < 2)
                                Data = "00" + Data;
                            else if (Data.Length < 3)
                                Data = '0' + Data;
                        }
                        sStrArray[4] += Data.ToUpper() + " ";
                    }
                }
                // Cell 0 shows the 29-bit ID: with "0x" in front in hex, plain in decimal, blank
                // for error frames, and with "x" appended when the frame is extended.
                sStrArray[1] = Convert.ToString(inData.SoftwareChannel, 10);
                if (inData.isErrorFrame)
                {
                    sStrArray[0] = " ";
                }
                else if (numberBase == 16)
                {
                    sStrArray[0] = "0x" + Convert.ToString(inData.CanId_29bit, numberBase).ToUpper();
                }
                else if (numberBase == 10)
                {
                    sStrArray[0] = Convert.ToString(inData.CanId_29bit, numberBase).ToUpper();
                }

                if (inData.isExtended)
                {
                    sStrArray[0] += 'x';
                }

                // Flag cell: "F" for an FD frame, followed by "B" when the bit rate switches and
                // "E" for the error state indicator, for example "FB"; classic frames get an empty
                // string. updateSortedColumnList builds the same string for FlgKey sorting.
                if (inData.isFDFormatIndicator)
                {
                    sStrArray[2] = "F";
                    if (inData.isBitRateSwitch)
                    {
                        sStrArray[2] += "B";
                    }
                    if(inData.isFDErrorStateIndicator)
                    {
                        sStrArray[2] += "E";
                    }
                }
                else
                {
                    sStrArray[2] = "";
                }

                // The time cell defaults to the frame's timestamp; in fixed view with Delta Time
                // on, it is replaced below by the delta stored for the key.
                sStrArray[5] = inData.Time.ToString("N", format);
                sStrArray[3] = Convert.ToString(inData.Dlc);//dlc decimal
                sStrArray[7] = inData.TXRX;
                // Error frames get no name or interpretation, and the interpretation cell stays
                // null when no decoder is selected.
                if (!inData.isErrorFrame)
                {
                    sStrArray[8] = inData.MessageName;
                    if (_protocolInterpretation != null)
                    {
                        sStrArray[9] = _protocolInterpretation.GetInterpretation(inData);
                    }
                }

                // Fixed view takes the count from the key at this position; the scrolling view
                // asks the buffer for the message count at that row.
                if (FixedView)
                {
                    IdKey key = (IdKey)_viewListBuffer.GetKeyFromSpecificLocation(dataAt);
                    int dataCount = key.COUNT;
                    sStrArray[6] = dataCount.ToString();
                    CDeltaTime deltaTime;
                    if (DeltaTime && _viewListBuffer.DeltaTimeList.TryGetValue((IComparable)key, out deltaTime))
                    {
                        sStrArray[5] = deltaTime.DeltaTime.ToString("N", format);
                    }
                }
                else
                {
                    sStrArray[6] = Convert.ToString(_viewListBuffer.GetMessageCount(dataAt));
                }
                return sStrArray;
            }
            return null;
        }
        
        /// <summary>
        /// Redraws the whole list into the double buffer and copies the result to the screen. The
        /// buffer stays locked for the whole pass, and TotalRowCount is rebuilt from zero, so the
        /// row positions used by scrolling and clicks match what is drawn. Nothing is drawn when
        /// double buffering is not available.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            int firstRowCounter;
            string[] data;
            int MessageCount = 0;
            CanMessageData can_data;
            Brush MessageBackColor;

            try
            {
                if (memGraphics.CanDoubleBuffer())
                {
                    // Only the clip rectangle is cleared; the rest of the buffer keeps its earlier
                    // content.
                    memGraphics.g.FillRectangle(new SolidBrush(SystemColors.Window), e.ClipRectangle.X, e.ClipRectangle.Y, e.ClipRectangle.Width, e.ClipRectangle.Height);
                    // re-draw header
                    header.Location = new Point(-hScrollBar1.Value, 0);
                    // printRegion is the cursor for one row: it starts under the header, is one
                    // font height tall, and is shifted left by the horizontal scroll.
                    printRegion.Y = header.Bottom;
                    printRegion.Height = font.Height;
                    printRegion.X = -hScrollBar1.Value; // Because Horizontal hScrollbar value can be not zero

                    lock (_viewListBuffer)
                    {
                        _viewListBuffer.TotalRowCount = 0;
                        if (FixedView)
                        {
                            // Sort keys are rebuilt from the current entries before every
                            // fixed-view draw, because counts, times and names change as frames
                            // arrive.
                            this.updateSortedColumnList();
                            
                            // key must be fixed - we show only one time the data
                            // first row is the first row of printing
                            if (isAscending == false)
                            {
                                // Descending order starts at the last index.
                                for (int i = _viewListBuffer.FixedViewListCount - 1; i >= 0; i--)
                                {
                                    can_data = (CanMessageData)_viewListBuffer.GetDataAt(i, FixedView);
                                    data = GetPrintableData(i, NumberFormat);
                                    MessageProsessing(can_data, data, MessageCount);
                                    MessageCount++;
                                }
                            }
                            else
                            {
                                // Every entry is visited in either direction, even when it is off
                                // screen, because MessageProsessing must count the rows of all
                                // messages and record their positions; only rows at or below the
                                // scroll value are drawn.
                                for (int i = 0; i < _viewListBuffer.FixedViewListCount; i++)
                                {
                                    can_data = (CanMessageData)_viewListBuffer.GetDataAt(i, FixedView);
                                    data = GetPrintableData(i, NumberFormat);
                                    MessageProsessing(can_data, data, MessageCount);
                                    MessageCount++;
                                }
                            }
                            // The scroll bar appears only when the counted rows, including
                            // expanded signal rows, exceed the visible line count _iPrintLength.
                            this.SetScrollBarSize();
                            if (_viewListBuffer.TotalRowCount > _iPrintLength)
                            {
                                vScrollBar1.Visible = true;
                            }
                            else
                            {
                                vScrollBar1.Visible = false;
                            }
                        }
                        else
                        {
                            this.SetScrollBarSize();
                            // While updating live (bUpdate), the scroll bar is hidden and drawing
                            // starts from the row GetFirstRow returns for the scroll Maximum,
                            // which follows the newest data; when paused, it starts from the
                            // user's scroll value.
                            if (bUpdate || vScrollBar1.Maximum < 1)
                            {
                                vScrollBar1.Visible = false;
                            }
                            else if (vScrollBar1.Maximum > 0)
                            {
                                vScrollBar1.Visible = true;
                            }

                            if (bUpdate)
                            {
                                firstRowCounter = _viewListBuffer.GetFirstRow(vScrollBar1.Maximum, _iPrintLength, FixedView);
                            }
                            else
                            {
                                firstRowCounter = _viewListBuffer.GetFirstRow(vScrollBar1.Value, _iPrintLength, FixedView);
                            }

                            // Draws at most _iPrintLength rows and stops early when GetNextRow
                            // returns −1. Rows alternate between the two blues by their index on
                            // screen, or are white when colors are off.
                            for (int i = 0; (i < _iPrintLength) && (firstRowCounter != -1); i++)
                            {
                                data = GetPrintableData(firstRowCounter, NumberFormat);
                                if (ShowColor)
                                {
                                    if (MessageCount % 2 == 0)
                                    {
                                        MessageBackColor = _Blue;
                                    }
                                    else
                                    {
                                        MessageBackColor = _LightBlue;
                                    }
                                }
                                else
                                {
                                    MessageBackColor = Brushes.White;
                                }
                                DrawLine(data, MessageBackColor);
                                MessageCount++;
                                firstRowCounter = _viewListBuffer.GetNextRow(firstRowCounter, FixedView);
                            }
                        }
                        // Fills from the current row position to the bottom of the client area,
                        // across the whole scrollable width, with the faint background blue.
                        if (ShowColor)
                        {
                            printRegion.Width = ClientRectangle.Width + hScrollBar1.Maximum;
                            printRegion.Height = ClientRectangle.Height - printRegion.Y;

                            memGraphics.g.FillRectangle(_BackgroundBlue, printRegion);
                        }
                        else
                        {
                            MessageBackColor = Brushes.White;
                        }
                    }
                
                    // Rectangles in drawRectangle are outlined on top of the rows before the
                    // buffer is shown.
                    if (drawRectangle != null)
                    {
                        memGraphics.g.DrawRectangles(Pens.Black, drawRectangle);
                    }
                
                    memGraphics.Render(e.Graphics);
                
                    // The header is redrawn after the buffer is rendered so it stays above the
                    // list.
                    header.Invalidate();
                    header.Update();
                }
            }
            catch (ListViewException lvex)
            {
                // NOP
            }
        }
        
        /// <summary>
        /// Draws one fixed-view message row and its expanded signal rows, and records which rows
        /// they occupy. firstRow is the row counter before the message and lastRow the counter
        /// after its signal rows. For example, a message starting at row 10 with three visible
        /// signals gets firstRow 10 and lastRow 13, and leaves TotalRowCount at 14. Rows above the
        /// scroll value are counted but not drawn.
        /// </summary>
        private void MessageProsessing(CanMessageData inData, string[] line, int MessageCount)
        {
            int firstRow, lastRow;
            Brush MessageBackColor;
            List<uint> HighlightedMessagesList = _viewListBuffer.HighlightedList;

            if (inData != null && line != null)
            {
                firstRow = _viewListBuffer.TotalRowCount;
                // if rowcount < vscroll, then dont't be drawn.
                if (_viewListBuffer.TotalRowCount >= vScrollBar1.Value)
                {
                    if (ShowColor)
                    {
                        if (MessageCount % 2 == 0)
                        {
                            MessageBackColor = _Blue;
                        }
                        else
                        {
                            MessageBackColor = _LightBlue;
                        }
                    }
                    else
                    {
                        MessageBackColor = Brushes.White;
                    }
                    // Highlighting takes precedence over striping: any message whose 29-bit ID is
                    // in the highlight list is drawn in lemon chiffon.
                    if (HighlightedMessagesList.Contains(inData.CanId_29bit))
                    {
                        MessageBackColor = _lemonChiffon;
                    }
                    
                    // The plus/minus cell is drawn first; it moves printRegion.X past section 0
                    // before DrawLine runs.
                    DrawPlusMinusImage(inData, MessageBackColor);
                    
                    DrawLine(line, MessageBackColor);
                    MessageCount++;
                }
                // Signal rows are processed even when the message row itself is scrolled off, so
                // the row count stays complete.
                if (inData.isExpanded)
                {
                    SignalProsessingForExpandedMessage(inData);
                }
                lastRow = _viewListBuffer.TotalRowCount;
                _viewListBuffer.TotalRowCount++;
                if (_viewListBuffer != null)
                {
                    _viewListBuffer.SetCANMessageLocation(inData, firstRow, lastRow);
                }
            }
        }
        
        /// <summary>
        /// Draws one row for each signal that can be shown, for an expanded message defined in the
        /// database, directly below the message row. Each counted signal raises TotalRowCount
        /// before the visibility test, so signal rows continue the numbering from the message's own
        /// row. The stripes restart at grey for every message because MessageCount is local.
        /// </summary>
        private void SignalProsessingForExpandedMessage(CanMessageData inData)
        {
            bool bDraw;
            // A separate physical presenter decodes multiplexor values for the filter below.
            DataPresenterPhysical PhysicalPresenter = new DataPresenterPhysical();
            int MessageCount = 0;

            if (inData.isExpanded && inData.isDefinedInDataBase)
            {
                Brush MessageBackColor;

                int iCount = CanCommon.DataBasesManager.Instance.GetSignalCount(inData.CanId_32bit, inData.SoftwareChannel);

                // Layout in pixels from the row's left edge at zero scroll: name at 25 (230 wide),
                // symbolic value at 280 (200 wide), physical value at 505 (140 wide), unit at 670
                // (100 wide). Each step adds the column width plus 25.
                int xSpace = 25, secondXSpace = 25;
                int SignalNameWidth = 230, SignalCompactValueWidth = 200, SignalPhysicalValueWidth = 140, SignalUnitWidth = 100;

                for (int Index = 0; Index < iCount; Index++)
                {
                    bDraw = true;
                    CSignalObject signal = CanCommon.DataBasesManager.Instance.GetSignal(inData.CanId_32bit, inData.SoftwareChannel, Index);

                    // A multiplexed signal is shown only when its multiplexor's decoded value in
                    // this frame equals the signal's MultiplexorValue; a multiplexed signal
                    // without a multiplexor signal is never shown.
                    if (signal.isMultiplexed)
                    {
                        bDraw = false;
                        if (signal.MultiplexorSignal != null && signal.MultiplexorValue == Convert.ToUInt32(PhysicalPresenter.GetDataPresentated(signal.MultiplexorSignal, inData.CanData, CultureInfo.InvariantCulture)))
                        {
                            bDraw = true;
                        }
                    }
                    // Signals with the attribute SigType "7" are skipped entirely when their
                    // decoded value is 0 or 65535; the value must parse as a uint, or uint.Parse
                    // throws.
                    if (signal._Attributes.ContainsKey("SigType") && signal._Attributes["SigType"] == "7") // ECU DataBase attribute.
                    {
                        switch (uint.Parse(_PhysicalDataPresenter.GetDataPresentated(signal, inData.CanData, CultureInfo.InvariantCulture)))
                        {
                            case 0:
                                continue;
                            case 65535:
                                continue;
                        }
                    }
                    if (bDraw)
                    {
                        _viewListBuffer.TotalRowCount++;
                       
                        if (_viewListBuffer.TotalRowCount >= vScrollBar1.Value)
                        {
                            if (ShowColor)
                            {
                                if (MessageCount % 2 == 0)
                                {
                                    MessageBackColor = _grey;
                                }
                                else
                                {
                                    MessageBackColor = _lightGrey;
                                }

                                // The stripe spans the whole scrollable width, at printRegion's
                                // current Y.
                                printRegion.Width = ClientRectangle.Width + hScrollBar1.Maximum;
                                Region backGroundRegion = new Region(printRegion);
                                memGraphics.g.FillRegion(MessageBackColor, backGroundRegion);
                            }
                            else
                            {
                                MessageBackColor = Brushes.White;
                            }

                            printRegion.X += xSpace;
                            printRegion.Width = SignalNameWidth;
                            // Multiplexor signals are marked with " [M]" after their name.
                            if (signal.isMultiPlextor)
                            {
                                memGraphics.g.DrawString(signal.SignalName + " [M]", font, Brushes.Black, printRegion);
                            }
                            else
                            {
                                memGraphics.g.DrawString(signal.SignalName, font, Brushes.Black, printRegion);
                            }

                            printRegion.X += SignalNameWidth + secondXSpace;
                            if (signal._Attributes.ContainsKey("SigType") && signal._Attributes["SigType"] == "7") // ECU DataBase attribute.
                            {
                                // This branch replaces the value, physical and unit columns with
                                // three decoded fields, starting 150 px left of the usual value
                                // column: SPN at 130, FMI at 425 and OC at 660 at zero scroll.
                                int printWidthSPN = 270;
                                int printWidthFMI = 210;
                                int printWidthOC = 70;

                                var inter = J1939Interpretation.GetInstance();


                                var data = _PhysicalDataPresenter.GetDataPresentated(signal, inData.CanData, CultureInfo.InvariantCulture);
                                uint hexValue = uint.Parse(data);

                                // The 32-bit value is split into three fields. SPN takes the low
                                // two bytes, plus the top three bits of the third byte as bits 16
                                // to 18. FMI takes the low five bits of the third byte, and OC the
                                // low seven bits of the fourth. Example: 0x0A6E1234 gives SPN 0x34
                                // + 0x1200 + (0x60 << 11) = 0x31234 = 201268, FMI 0x6E & 0x1F =
                                // 14, and OC 0x0A & 0x7F = 10.
                                uint SPN = ((hexValue >> 0) & 0xFF) + (((hexValue >> 8) & 0xFF) << 8) + (((hexValue >> 16) & 0xE0) << 11);
                                uint FMI = ((hexValue >> 16) & 0x1F);
                                uint OC = ((hexValue >> 24) & 0x7F);

                                // Each field is printed as text with its number in parentheses;
                                // the SPN name comes from the shared J1939 instance and the FMI
                                // text from fmiText.
                                string printPhysicalSPN = inter.getSpnName(SPN) + " (" + SPN.ToString() + ")";
                                string printPhysicalFMItext = fmiText(FMI) + " (" + FMI.ToString() + ")";
                                string printPhysicalExt = "OC: " + OC.ToString();

                                // Left shift
                                printRegion.X -= 150;

                                // SPN
                                printRegion.Width = printWidthSPN;
                                memGraphics.g.DrawString(printPhysicalSPN, font, Brushes.Black, printRegion);

                                printRegion.X += printWidthSPN + secondXSpace;

                                // FMI
                                printRegion.Width = printWidthFMI;
                                memGraphics.g.DrawString(printPhysicalFMItext, font, Brushes.Black, printRegion);

                                printRegion.X += printWidthFMI + secondXSpace;

                                // OC
                                printRegion.Width = printWidthOC;
                                memGraphics.g.DrawString(printPhysicalExt, font, Brushes.Black, printRegion);

                                printRegion.X += printWidthOC + secondXSpace;
                            }
                            else
                            {
                                printRegion.Width = SignalCompactValueWidth;
                                // Symbolic text is drawn only for signals with signal values;
                                // otherwise that column stays empty, while the physical value and
                                // the unit still appear.
                                if (signal.getSignalValueCount() > 0) memGraphics.g.DrawString(_SymbolicDataPresenter.GetDataPresentated(signal, inData.CanData, CultureInfo.InvariantCulture), font, Brushes.Black, printRegion);

                                printRegion.X += SignalCompactValueWidth + secondXSpace;
                                printRegion.Width = SignalPhysicalValueWidth;
                                memGraphics.g.DrawString(_PhysicalDataPresenter.GetDataPresentated(signal, inData.CanData, CultureInfo.InvariantCulture), font, Brushes.Black, printRegion);

                                printRegion.X += SignalPhysicalValueWidth + secondXSpace;
                                printRegion.Width = SignalUnitWidth;
                                memGraphics.g.DrawString(signal.strUnit, font, Brushes.Black, printRegion);

                                printRegion.X += SignalUnitWidth + secondXSpace;
                            }

                            // Moves to the next row: Y advances one font height and X returns to
                            // the scrolled left edge, ready for the next signal or the next
                            // message.
                            printRegion.Y += font.Height;

                            printRegion.X = -hScrollBar1.Value;
                            MessageCount++;
                        }
                    }
                } // end of iCount

                // After the last signal, a grid line is drawn along the top of the next row,
                // closing off the expanded block.
                printRegion.Width = ClientRectangle.Width + hScrollBar1.Maximum;
                if (ShowGrids)
                {
                    memGraphics.g.DrawLine(Pens.LightGray, printRegion.Left, printRegion.Top, printRegion.Right, printRegion.Top);
                }
            }
        }

        /// <summary>
        /// Maps a 5-bit FMI (0 to 31) to fixed text. Values 22 to 30 share "Reserved", and anything
        /// above 31, which the caller's 5-bit mask cannot produce, gives "Unknown FMI".
        /// </summary>
        private string fmiText(uint fmi)
        {
            switch (fmi)
            {
                case 0:
                    return "Above Normal, Severe";
                case 1:
                    return "Below Normal, Severe";
                case 2:
                    return "Erratic or Intermittent";
                case 3:
                    return "Voltage Above Normal";
                case 4:
                    return "Voltage Below Normal";
                case 5:
                    return "Current Below Normal";
                case 6:
                    return "Current Above Normal";
                case 7:
                    return "Mechanical System";
                case 8:
                    return "Abnormal Frequency";
                case 9:
                    return "Abnormal Update Rate";
                case 10:
                    return "Abnormal Rate of Change";
                case 11:
                    return "Root Cause Not Known";
                case 12:
                    return "Bad ECU";
                case 13:
                    return "Out of Calibration";
                case 14:
                    return "Special Instructions";
                case 15:
                    return "Above Normal, Mild";
                case 16:
                    return "Above Normal, Moderate";
                case 17:
                    return "Below Normal, Mild";
                case 18:
                    return "Below Normal, Moderate";
                case 19:
                    return "Network Data In Error";
                case 20:
                    return "Data Drifted High";
                case 21:
                    return "Data Drifted Low";
                case 22:
                case 23:
                case 24:
                case 25:
                case 26:
                case 27:
                case 28:
                case 29:
                case 30:
                    return "Reserved";
                case 31:
                    return "Condition Exists";
                default:
                    return "Unknown FMI";
            }
        }
        /// <summary>
        /// first place'+' sign
        /// </summary>
        /// <param name="inData"></param>
        private void DrawPlusMinusImage(CanMessageData inData, Brush MessageBackColor)
        {
            // The cell is as wide as header section 0; white rows are not filled and keep the
            // cleared buffer.
            printRegion.Width = header.Sections[0].Width;

            if (inData.isDefinedInDataBase) // must checked designed message only
            {
                Image plusOrMinusImage;
                // Draw expand image
                if (inData.isExpanded)
                {

                    plusOrMinusImage = Resources.do_not_disturb_on_16dp_46152F_FILL0_wght700_GRAD200_opsz20;
                }
                else
                {
                    plusOrMinusImage = Resources.add_circle_16dp_46152F_FILL0_wght700_GRAD200_opsz20;
                }

                // Fill the line brush color before mark the plus or minus
                if (MessageBackColor != Brushes.White)
                {
                    Region BackGroundRegion = new Region(printRegion);
                    memGraphics.g.FillRegion(MessageBackColor, BackGroundRegion);
                }

                // Draw the plus or minus mark
                int markingImageWidth = 15;
                int markingImageHeight = 15;
                // The 15 × 15 image is centred in the column width, measured from the buffer's
                // left edge: with section 0 at 19 px, x = (19 − 15) / 2 = 2. A minus image is used
                // when the message is expanded and a plus image when it is collapsed.
                Rectangle destRect = new Rectangle((((int)printRegion.Width - markingImageWidth) / 2), (int)printRegion.Y, markingImageWidth, markingImageHeight);
                memGraphics.g.DrawImage(plusOrMinusImage, destRect);
            }
            else
            {
                if (MessageBackColor != Brushes.White)
                {
                    Region Region1 = new Region(printRegion);
                    memGraphics.g.FillRegion(MessageBackColor, Region1);
                }
            }

            // These grid lines cover only the bottom and right edges of this cell.
            if (ShowGrids)
            {
                memGraphics.g.DrawLine(Pens.LightGray, printRegion.Left, printRegion.Bottom, printRegion.Right, printRegion.Bottom);
                memGraphics.g.DrawLine(Pens.LightGray, printRegion.Right, printRegion.Bottom, printRegion.Right, printRegion.Top);
            }
            // Leaves printRegion.X at the start of the ID column for the text cells.
            printRegion.X += header.Sections[0].Width;
        }

        /// <summary>
        /// Header clicks act only in fixed view; the early return happens inside the lock and skips
        /// the repaint. Any known column text selects the sort key type, and unknown text returns
        /// without repainting.
        /// </summary>
        private void header_SectionClick(object sender, JALVAVEL.Windows.HeaderSectionEventArgs ea)
        {
            bool bSpecialMarkPressed = false;
            lock (_viewListBuffer)
            {
                if (!FixedView)
                    return;

                IComparable oldKey = _key;
                // The "+"/"−" section expands or collapses every database-defined entry at once
                // and leaves sorting unchanged. "−" here is the Unicode minus sign, and the text
                // set below must use the same character for the next comparison to match.
                if (ea.Item.Text == "+" | ea.Item.Text == "−")
                {
                    _isAllExpanded = !_isAllExpanded;
                    bSpecialMarkPressed = true;
                    ea.Item.Text = _isAllExpanded ? "−" : "+";
                    foreach (CanMessageData data in _viewListBuffer.FixedViewList.Values)
                    {
                        if (data.isDefinedInDataBase)
                            data.isExpanded = _isAllExpanded;
                    }

                    // When be collapsed, then select the last item.
                    if (!_isAllExpanded && vScrollBar1.Value >= _viewListBuffer.FixedViewListCount - _iPrintLength)
                    {
                        // After collapsing all entries, a scroll value beyond the last page is
                        // pulled back. For example, 120 entries with 30 visible lines cap it at
                        // 90, or at 0 when there are fewer entries than lines.
                        vScrollBar1.Value = Math.Max(_viewListBuffer.FixedViewListCount - _iPrintLength, 0);
                    }
                }
                else if (ea.Item.Text == "ID")
                {
                    _key = new IdKey();
                }
                else if (ea.Item.Text == "Ch")
                {
                    _key = new ChannelKey();
                }
                else if (ea.Item.Text == "Flag")
                {
                    _key = new FlgKey();
                }
                else if (ea.Item.Text == "DLC")
                {
                    _key = new DlcKey();
                }
                else if (ea.Item.Text == "Data")
                {
                    _key = new DataKey();
                }
                else if (ea.Item.Text == "Time")
                {
                    _key = new TimeStampKey();
                }
                else if (ea.Item.Text == "Δt")
                {
                    _key = new DeltaTimeKey();
                }
                else if (ea.Item.Text == "Count")
                {
                    _key = new CountKey();
                }
                else if (ea.Item.Text == "Dir")
                {
                    _key = new DirKey();
                }
                else if (ea.Item.Text == "Name")
                {
                    _key = new NameKey();
                }
                else if (ea.Item.Text == "Interpretation")
                {
                    _key = new InterpretationKey();
                }
                else
                {
                    return;
                }

                // Clicking the column already used for sorting flips the direction, and clicking a
                // new column sorts ascending. Types are compared because _key is replaced by a new
                // instance on every click.
                if (!bSpecialMarkPressed)
                {
                    if (oldKey.GetType() != _key.GetType())
                    {
                        isAscending = true;
                    }
                    else
                    {
                        if (isAscending)
                        {
                            isAscending = false;
                        }
                        else
                        {
                            isAscending = true;
                        }
                    }
                }
            }
            Invalidate();
        }
        

        /// <summary>
        /// Rebuilds SortedColumnList from scratch with one pair per fixed-view entry: a sort key
        /// built from the selected column's value, paired with the entry's communication key.
        /// OnPaint calls this before every fixed-view draw, so the order follows the current column
        /// and data. An ID sort reuses the stored IdKey itself.
        /// </summary>
        private void updateSortedColumnList()
        {
            lock (_viewListBuffer)
            {
                _viewListBuffer.SortedColumnList.Clear();
                // Multiplexor value from the message's first multiplexor signal; most key types
                // receive it, but DataKey and TimeStampKey are built without it.
                uint muxValue = 0;
                for (int i = 0; i < _viewListBuffer.FixedViewListCount; i++)
                {
                    IdKey communicationKey = (IdKey)_viewListBuffer.FixedViewList.Keys[i];
                    CanMessageData data = (CanMessageData)_viewListBuffer.FixedViewList.Values[i];
                    CCanMessageObject curmessage = CanCommon.DataBasesManager.Instance.GetMessageFromMessageList(data.CanId_32bit, data.SoftwareChannel);
                    
                    if (curmessage != null)
                    {
                        foreach (CSignalObject curSignalObj in curmessage.SIGNALOBJLIST)
                        {
                            if (curSignalObj.isMultiPlextor)
                            {
                                string MUX = _PhysicalDataPresenter.GetDataPresentated(curSignalObj, data.CanData, CultureInfo.InvariantCulture);
                                muxValue = Convert.ToUInt32(MUX);
                                break;
                            }
                        }
                    }

                    IComparable key;
                    if (_key is IdKey)
                    {
                        key = communicationKey;
                    }
                    else if (_key is ChannelKey)
                    {
                        key = new ChannelKey(data.isErrorFrame, data.CanId_32bit, data.SoftwareChannel, data.IsTx, muxValue);
                    }
                    else if (_key is FlgKey)
                    {
                        // Same flag string as cell 2 of GetPrintableData, so sorting matches what
                        // the Flag column shows.
                        string FD = "";

                        if (data.isFDFormatIndicator)
                        {
                            FD = "F";
                            if (data.isBitRateSwitch)
                            {
                                FD += "B";
                            }
                            if (data.isFDErrorStateIndicator)
                            {
                                FD += "E";
                            }
                        }

                        key = new FlgKey(data.isErrorFrame, data.CanId_32bit, data.SoftwareChannel, FD, data.IsTx, muxValue);
                    }
                    else if (_key is DlcKey)
                    {
                        key = new DlcKey(data.isErrorFrame, data.CanId_32bit, data.SoftwareChannel, data.Dlc, data.IsTx, muxValue);
                    }
                    else if (_key is DataKey)
                    {
                        key = new DataKey(data.isErrorFrame, data.CanId_32bit, data.SoftwareChannel, data.Dlc, data.CanData, data.IsTx);
                    }
                    else if (_key is TimeStampKey)
                    {
                        key = new TimeStampKey(data.isErrorFrame, data.CanId_32bit, data.SoftwareChannel, data.Time, data.IsTx);
                    }
                    else if (_key is DeltaTimeKey)
                    {
                        // The delta and the count come from the buffer's per-key records, looked
                        // up with the communication key.
                        key = new DeltaTimeKey(data.isErrorFrame, data.CanId_32bit, data.SoftwareChannel, _viewListBuffer.DeltaTimeList[communicationKey].DeltaTime, data.IsTx, muxValue);
                    }
                    else if (_key is CountKey)
                    {
                        key = new CountKey(data.isErrorFrame, data.CanId_32bit, data.SoftwareChannel, communicationKey.COUNT, data.IsTx, muxValue);
                    }
                    else if (_key is DirKey)
                    {
                        key = new DirKey(data.isErrorFrame, data.CanId_32bit, data.SoftwareChannel, data.IsTx, muxValue);
                    }
                    else if (_key is NameKey)
                    {
                        key = new NameKey(data.isErrorFrame, data.CanId_32bit, data.SoftwareChannel, data.IsTx, data.MessageName, muxValue);
                    }
                    else if (_key is InterpretationKey)
                    {
                        // Entries without an interpretation, or with an empty one, sort under the
                        // empty string.
                        if (_protocolInterpretation != null && _protocolInterpretation.GetInterpretation(data).Length > 0)
                        {
                            key = new InterpretationKey(data.isErrorFrame, data.CanId_32bit, data.SoftwareChannel, data.IsTx, _protocolInterpretation.GetInterpretation(data), muxValue);
                        }
                        else
                        {
                            key = new InterpretationKey(data.isErrorFrame, data.CanId_32bit, data.SoftwareChannel, data.IsTx, "", muxValue);
                        }
                    }
                    else
                    {
                        key = communicationKey;
                    }
                    _viewListBuffer.AddToSortedColumnList(key, communicationKey);
                }
            }
        }
        #endregion

        /// <summary>
        /// Null-conditional invoke: nothing happens when no handler is attached.
        /// </summary>
        protected virtual void OnInterpretationChangedToNone(EventArgs e)
        {
            InterpretationChangedToNone?.Invoke(this, e);
        }

        protected virtual void OnInterpretationChangedToCANopen(EventArgs e)
        {
            InterpretationChangedToCANopen?.Invoke(this, e);
        }

        protected virtual void OnInterpretationChangedToJ1939(EventArgs e)
        {
            InterpretationChangedToJ1939?.Invoke(this, e);
        }

        protected virtual void OnLoadedNewControls(EventArgs e)
        {
            LoadedNewControls?.Invoke(this, e);
        }

        /// <summary>
        /// Going on bus restarts live updating and clears the list, resetting the sort to ID
        /// ascending, collapsing all entries and setting the header mark back to "+". Going off bus
        /// only stops updating, so the captured data stays available for copying and inspection.
        /// </summary>
        public void SetCtrlOnOffBusState(bool Onbus)
        {
            _OnBus = Onbus;
            if (_OnBus)
            {
                bUpdate = true; // start
                this.ClearDataValues();
                _key = new IdKey();
                isAscending = true;
                _isAllExpanded = false;
                headerSection1.Text = "+";
                this.Invalidate();
            }
            else
            {
                bUpdate = false; // stop
            }
        }  

        public void SendCANBusStatistic(CanBusStatisticInfo CANBusStatisticInfo)
        {
            // NOP
        }

        /// <summary>
        /// Returns the menu-bar original, not the cloned context menu.
        /// </summary>
        public MenuItem GetContextMenu()
        {
            return _traceListMenu;
        }

        public void SetAvailableChannels(string[] availableChannels)
        {
            //NOP
        }

        /// <summary>
        /// Acts only when the two states disagree, since bUpdate is the opposite of paused: pausing
        /// while bUpdate is true sets it to false, and repeated calls with the same value change
        /// nothing.
        /// </summary>
        public void SetPause(bool isPaused)
        {
            if (bUpdate == isPaused)
                bUpdate = !isPaused;
        }

        /// <summary>
        /// Writes the view flags, the interpretation and the column widths into conf. With the
        /// three decoders used here, exactly one interpretation flag ends up true.
        /// </summary>
        public void GetControlConfigurationToSave(ref cantrace_config conf)
        {
            conf._traceTabConfig.SHOWGRIDS = this.ShowGrids;
            conf._traceTabConfig.FIXEDVIEW = this.FixedView;
            conf._traceTabConfig.DELTATIME = this.DeltaTime;
            conf._traceTabConfig.isColorsShown = this.ShowColor;
            conf._traceTabConfig.NoneInterpretation = _protocolInterpretation == null ? true : false;
            conf._traceTabConfig.CANopenInterpretation = _protocolInterpretation is CANopenInterpretation ? true : false;
            conf._traceTabConfig.J1939Interpretation = _protocolInterpretation is J1939Interpretation ? true : false;

            for (int i = 0; i < header.Sections.Count; i++)
            {
                // Each column is keyed by its section type name plus its text, with the delta-time
                // title mapped to "Time", so the key is the same in both time modes.
                string columnName = header.Sections[i].GetType().ToString() + header.Sections[i].Text;
                if (header.Sections[i].Text == 'Δ'.ToString() + 't')
                {
                    columnName = header.Sections[i].GetType().ToString() + "Time";
                }
                int columnWidth = header.Sections[i].Width;
                conf._traceTabConfig._headerColumnList.Add(columnName, new HeaderColumn(columnName, 0, columnWidth)); //Key is class name + header name
            }
        }
        /// <summary>
        /// Restores the flags first, then retitles the Time column to match DeltaTime, then sets
        /// the interpretation through the same handlers the menu uses, which also raise the change
        /// events. When all three interpretation flags are false, the current decoder is kept.
        /// </summary>
        public void SetLoadedConfigurationToControl(ref cantrace_config conf)
        {
            this.FixedView = conf._traceTabConfig.FIXEDVIEW;
            this.DeltaTime = conf._traceTabConfig.DELTATIME;
            int index = FindColumnByText("Time");
            if (index >= 0)
            {
                if (DeltaTime)
                {
                    header.Sections[index].Text = 'Δ'.ToString() + "t";
                }
                else
                {
                    header.Sections[index].Text = "Time";
                }
            }
            this.ShowGrids = conf._traceTabConfig.SHOWGRIDS;
            this.ShowColor = conf._traceTabConfig.isColorsShown;
            if (conf._traceTabConfig.NoneInterpretation)
            {
                SelectInterPretationNone(null, null);
            }
            else if (conf._traceTabConfig.CANopenInterpretation)
            {
                SelectInterPretationCANopen(null, null);
            }
            else if (conf._traceTabConfig.J1939Interpretation)
            {
                SelectInterPretationJ1939(null, null);
            }

            try
            {
                // Widths are restored only when the saved list has as many columns as the header.
                // A missing key or a bad index ends the loop, leaving earlier columns restored and
                // later ones unchanged.
                if (header.Sections.Count == conf._traceTabConfig._headerColumnList.Count)
                {
                    for (int i = 0; i < header.Sections.Count; i++)
                    {
                        var key = header.Sections[i].GetType().ToString() + header.Sections[i].Text;
                        if (header.Sections[i].Text == 'Δ'.ToString() + "t")
                        {
                            key = header.Sections[i].GetType().ToString() + "Time";
                        }
                        HeaderColumn hc = conf._traceTabConfig._headerColumnList[key];

                        header.Sections[i].Width = hc.COLUMNWIDTH;
                    }
                }
            }
            catch (KeyNotFoundException e)
            {

            }
            catch (IndexOutOfRangeException e)
            {

            }

            // Raised last, after every setting has been applied.
            OnLoadedNewControls(EventArgs.Empty);
        }

        #region ICANDataGUIInterface Members
        public bool IsContainingDBCSignalList()
        {
            return false;
        }

        public void SetDBCSignalList(List<DBCSignal> signalList)
        {
        }

        #endregion

        #region ICANDataGUIInterface Members

        /// <summary>
        /// Shows or hides only the menu-bar Trace menu; the control's context menu is not affected.
        /// </summary>
        public void SetMenuItemVisible(bool value)
        {
            this._traceListMenu.Visible = value;
        }

        public string GetStatusBarInfo()
        {
            return string.Empty;
        }

        public void RefreshControlData()
        {

        }

        /// <summary>
        /// Resets the view options to their defaults and removes all captured data. Section 6 is
        /// the Time column in the order InitializeComponent sets, so its title returns from "Δt" to
        /// "Time".
        /// </summary>
        public void ClearData()
        {
            this.ShowGrids = false;
            this.FixedView = false;
            this.DeltaTime = false;
            this.ShowColor = true;
            this._protocolInterpretation = null;
            this.header.Sections[6].Text = "Time";
            this.ClearDataValues();
        }

        public void SetControlListHandle(ControlListDelegate getControlList)
        {

            
        }

        /// <summary>
        /// Base for the ID and data cells, which GetPrintableData handles as 16 or 10; the repaint
        /// shows the new base at once.
        /// </summary>
        public void SetNumberBase(int value)
        {
            this.NumberFormat = value;
            this.Invalidate();
        }

        #endregion

        #region ICANDataGUIInterface Members

        public void KillAllSendingThreads()
        {

        }
        #endregion
        #region ICANDataGUIInterface Members

        public void SetCounter(StatisticCounter _statisticCounter)
        {
        }

        #endregion
        #region ICANDataGUIInterface Members

        public List<DBCSignal> GetDBCSignalList()
        {
            return null;
        }
        #endregion
        #region ICANDataGUIInterface Members

        public void SetFDFormatindicator(bool[] setFDf)
        {
        }
        #endregion

        #region getControlName
        public string getName()
        {
            return ControlName;
        }
        #endregion

        #region for sidekick
        /// <summary>
        /// Sidekick entry points call the same handlers as the menu items, so their effects are
        /// identical.
        /// </summary>
        public void ChangeShowGrids()
        {
            this.ShowGridsEh(this, EventArgs.Empty);
        }

        public void ChangeFixedView()
        {
            // Delta Time is only meaningful in fixed view, so if fixed view ends up off while
            // delta time is on, delta time is toggled off too.
            this.FixedViewEh(this, EventArgs.Empty);

            if (!this.FixedView && this.DeltaTime)
            {
                this.DeltaTimeEh(this, EventArgs.Empty);
            }
        }

        public void ChangeDeltaTime()
        {
            // Delta time is toggled only in fixed view, matching the menu item that popUp disables
            // outside it.
            if (this.FixedView)
            {
                this.DeltaTimeEh(this, EventArgs.Empty);

            }
        }

        public void DoClearData()
        {
            this.ClearDataEh(this, EventArgs.Empty);
        }

        public void DoCopyToClipboard()
        {
            this.CopyToClipBoardEh(this, EventArgs.Empty);
        }

        public void ChangeShowColors()
        {
            this.ShowColorsEh(this, EventArgs.Empty);
        }
        public void ChangeToNone()
        {
            this.SelectInterPretationNone(this, EventArgs.Empty);
        }
        public void ChangeToCANopen()
        {
            this.SelectInterPretationCANopen(this, EventArgs.Empty);
        }
        public void ChangeToJ1939()
        {
            this.SelectInterPretationJ1939(this, EventArgs.Empty);
        }

        #endregion

        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates the header and its sections. The Sections.Add order fixes the column order as
        /// "+", ID, Ch, Flag, DLC, Data, Time, Count, Dir, Name, and other code uses positions 0
        /// and 6 directly. Section texts are also the strings header_SectionClick and the
        /// configuration keys match on, so renaming a section affects sorting and saved widths.
        /// </summary>
        private void InitializeComponent()
        {
            this.headerSectionId = new JALVAVEL.Windows.HeaderSection();
            this.headerSectionChn = new JALVAVEL.Windows.HeaderSection();
            this.headerSectionDlc = new JALVAVEL.Windows.HeaderSection();
            this.headerSectionData = new JALVAVEL.Windows.HeaderSection();
            this.headerSectionTime = new JALVAVEL.Windows.HeaderSection();
            this.headerSectionCount = new JALVAVEL.Windows.HeaderSection();
            this.headerSectionDirection = new JALVAVEL.Windows.HeaderSection();
            this.headerSectionMessageName = new JALVAVEL.Windows.HeaderSection();
            this.headerSection1 = new JALVAVEL.Windows.HeaderSection();
            this.headerSectionFlg = new JALVAVEL.Windows.HeaderSection();
            this.SuspendLayout();
            // 
            // vScrollBar1
            // 
            this.vScrollBar1.Location = new System.Drawing.Point(652, 20);
            this.vScrollBar1.Size = new System.Drawing.Size(15, 273);
            // 
            // hScrollBar1
            // 
            this.hScrollBar1.Maximum = 88;
            // 
            // header
            // 
            this.header.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.header.Clickable = true;
            this.header.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.header.Location = new System.Drawing.Point(0, 0);
            this.header.Name = "header";
            this.header.Sections.Add(this.headerSection1);
            this.header.Sections.Add(this.headerSectionId);
            this.header.Sections.Add(this.headerSectionChn);
            this.header.Sections.Add(this.headerSectionFlg);
            this.header.Sections.Add(this.headerSectionDlc);
            this.header.Sections.Add(this.headerSectionData);
            this.header.Sections.Add(this.headerSectionTime);
            this.header.Sections.Add(this.headerSectionCount);
            this.header.Sections.Add(this.headerSectionDirection);
            this.header.Sections.Add(this.headerSectionMessageName);
            this.header.Size = new System.Drawing.Size(755, 20);
            this.header.TabIndex = 2;
            this.header.SectionClick += new JALVAVEL.Windows.HeaderSectionEventHandler(this.header_SectionClick);
            // 
            // headerSectionId
            // 
            this.headerSectionId.Bitmap = null;
            this.headerSectionId.ContentAlign = System.Windows.Forms.HorizontalAlignment.Left;
            this.headerSectionId.ImageAlign = System.Windows.Forms.LeftRightAlignment.Left;
            this.headerSectionId.MaxWidth = 0;
            this.headerSectionId.MinWidth = 25;
            this.headerSectionId.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.headerSectionId.SortMark = JALVAVEL.Windows.HeaderSectionSortMarks.Non;
            this.headerSectionId.Tag = null;
            this.headerSectionId.Text = "ID";
            this.headerSectionId.Width = 94;
            // 
            // headerSectionChn
            // 
            this.headerSectionChn.Bitmap = null;
            this.headerSectionChn.ContentAlign = System.Windows.Forms.HorizontalAlignment.Left;
            this.headerSectionChn.ImageAlign = System.Windows.Forms.LeftRightAlignment.Left;
            this.headerSectionChn.MaxWidth = 0;
            this.headerSectionChn.MinWidth = 25;
            this.headerSectionChn.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.headerSectionChn.SortMark = JALVAVEL.Windows.HeaderSectionSortMarks.Non;
            this.headerSectionChn.Tag = null;
            this.headerSectionChn.Text = "Ch";
            this.headerSectionChn.Width = 25;
            // 
            // headerSectionDlc
            // 
            this.headerSectionDlc.Bitmap = null;
            this.headerSectionDlc.ContentAlign = System.Windows.Forms.HorizontalAlignment.Left;
            this.headerSectionDlc.ImageAlign = System.Windows.Forms.LeftRightAlignment.Left;
            this.headerSectionDlc.MaxWidth = 0;
            this.headerSectionDlc.MinWidth = 33;
            this.headerSectionDlc.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.headerSectionDlc.SortMark = JALVAVEL.Windows.HeaderSectionSortMarks.Non;
            this.headerSectionDlc.Tag = null;
            this.headerSectionDlc.Text = "DLC";
            this.headerSectionDlc.Width = 33;
            // 
            // headerSectionData
            // 
            this.headerSectionData.Bitmap = null;
            this.headerSectionData.ContentAlign = System.Windows.Forms.HorizontalAlignment.Left;
            this.headerSectionData.ImageAlign = System.Windows.Forms.LeftRightAlignment.Left;
            this.headerSectionData.MaxWidth = 0;
            this.headerSectionData.MinWidth = 40;
            this.headerSectionData.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.headerSectionData.SortMark = JALVAVEL.Windows.HeaderSectionSortMarks.Non;
            this.headerSectionData.Tag = null;
            this.headerSectionData.Text = "Data";
            this.headerSectionData.Width = 170;
            // 
            // headerSectionTime
            // 
            this.headerSectionTime.Bitmap = null;
            this.headerSectionTime.ContentAlign = System.Windows.Forms.HorizontalAlignment.Left;
            this.headerSectionTime.ImageAlign = System.Windows.Forms.LeftRightAlignment.Left;
            this.headerSectionTime.MaxWidth = 0;
            this.headerSectionTime.MinWidth = 50;
            this.headerSectionTime.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.headerSectionTime.SortMark = JALVAVEL.Windows.HeaderSectionSortMarks.Non;
            this.headerSectionTime.Tag = null;
            this.headerSectionTime.Text = "Time";
            this.headerSectionTime.Width = 100;
            // 
            // headerSectionCount
            // 
            this.headerSectionCount.Bitmap = null;
            this.headerSectionCount.ContentAlign = System.Windows.Forms.HorizontalAlignment.Left;
            this.headerSectionCount.ImageAlign = System.Windows.Forms.LeftRightAlignment.Left;
            this.headerSectionCount.MaxWidth = 0;
            this.headerSectionCount.MinWidth = 50;
            this.headerSectionCount.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.headerSectionCount.SortMark = JALVAVEL.Windows.HeaderSectionSortMarks.Non;
            this.headerSectionCount.Tag = null;
            this.headerSectionCount.Text = "Count";
            this.headerSectionCount.Width = 70;
            // 
            // headerSectionDirection
            // 
            this.headerSectionDirection.Bitmap = null;
            this.headerSectionDirection.ContentAlign = System.Windows.Forms.HorizontalAlignment.Left;
            this.headerSectionDirection.ImageAlign = System.Windows.Forms.LeftRightAlignment.Left;
            this.headerSectionDirection.MaxWidth = 0;
            this.headerSectionDirection.MinWidth = 25;
            this.headerSectionDirection.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.headerSectionDirection.SortMark = JALVAVEL.Windows.HeaderSectionSortMarks.Non;
            this.headerSectionDirection.Tag = null;
            this.headerSectionDirection.Text = "Dir";
            this.headerSectionDirection.Width = 25;
            // 
            // headerSectionMessageName
            // 
            this.headerSectionMessageName.Bitmap = null;
            this.headerSectionMessageName.ContentAlign = System.Windows.Forms.HorizontalAlignment.Left;
            this.headerSectionMessageName.ImageAlign = System.Windows.Forms.LeftRightAlignment.Left;
            this.headerSectionMessageName.MaxWidth = 0;
            this.headerSectionMessageName.MinWidth = 50;
            this.headerSectionMessageName.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.headerSectionMessageName.SortMark = JALVAVEL.Windows.HeaderSectionSortMarks.Non;
            this.headerSectionMessageName.Tag = null;
            this.headerSectionMessageName.Text = "Name";
            this.headerSectionMessageName.Width = 145;
            // 
            // headerSection1
            // 
            this.headerSection1.Bitmap = null;
            this.headerSection1.ContentAlign = System.Windows.Forms.HorizontalAlignment.Left;
            this.headerSection1.ImageAlign = System.Windows.Forms.LeftRightAlignment.Left;
            this.headerSection1.MaxWidth = 20;
            this.headerSection1.MinWidth = 19;
            this.headerSection1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.headerSection1.SortMark = JALVAVEL.Windows.HeaderSectionSortMarks.Non;
            this.headerSection1.Tag = null;
            this.headerSection1.Text = "+";
            this.headerSection1.Width = 19;
            // 
            // headerSectionFlg
            // 
            this.headerSectionFlg.Bitmap = null;
            this.headerSectionFlg.ContentAlign = System.Windows.Forms.HorizontalAlignment.Left;
            this.headerSectionFlg.ImageAlign = System.Windows.Forms.LeftRightAlignment.Left;
            this.headerSectionFlg.MaxWidth = 0;
            this.headerSectionFlg.MinWidth = 30;
            this.headerSectionFlg.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.headerSectionFlg.SortMark = JALVAVEL.Windows.HeaderSectionSortMarks.Non;
            this.headerSectionFlg.Tag = null;
            this.headerSectionFlg.Text = "Flag";
            this.headerSectionFlg.Width = 35;
            // 
            // CTraceListView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.Name = "CTraceListView";
            this.ResumeLayout(false);
        }
    }
}
