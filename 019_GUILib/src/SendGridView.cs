/*
 * Keeps an editable table of CAN messages to send, and below it a table of the signals of the
 * selected message. The rows are SendCanMessageDataGridItem objects held in a BindingList that is
 * bound to the upper grid. Each item created here gets its own J1939ProtocolEngine, which
 * SendCANFrame feeds with received frames. The row's Send button starts and stops the item, and
 * hands it NewCanFrameToSendEvent. The host supplies bus state, active devices, per-channel CAN FD
 * flags and channel names; together these decide which Send buttons and FDF, RTR and BRS cells are
 * usable. After the rows are rebuilt, the same refresh runs in order (multiplexor coloring,
 * FDF/RTR locks, DLC greying, Send button states), while cell events parse numbers in the chosen
 * base, clamp values and pull message data from DataBasesManager.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;

using log4net;

using CanCommon;
using CanCommon.Properties;
using CANLib;
using ConfXMLFileDef;
using DBCReader;
using J1939;


namespace GUILib 
{
  /// <summary>
  /// Summary description for SendGridView.
  /// </summary>
  public class SendGridView : UserControl, ICANDataGUIInterface
  {
    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components;

    /// <summary>
    /// Number base set by SetNumberBase. The message grid parses hex only when it is 16 and decimal
    /// otherwise. The signal formatting checks for 10 instead, so before any call (value 0) raw
    /// signal values display as hex.
    /// </summary>
    private int _numBase;
    /// <summary>
    /// The "&amp;Send" menu handed out by GetContextMenu; its items are the originals whose clones
    /// fill the control's own context menu.
    /// </summary>
    private MenuItem _sendMenu;
    /// <summary>
    /// The rows of the message grid. Start, stop, save, load and frame delivery all walk this list,
    /// and adding or removing an item adds or removes its row once the grid is bound.
    /// </summary>
    private BindingList<SendCanMessageDataGridItem> _sendCanMessageList;
    /// <summary>
    /// Per-channel CAN FD flags indexed by channel number, set by SetFDFormatindicator.
    /// SetAvailableChannels and channel edits index into it, so it has to be set before they run.
    /// </summary>
    private bool[] _setFDF;

    /// <summary>
    /// Backing list of dlcListBindingSource for the DLC drop-down. It starts as 0 to 8, and a DLC
    /// from a database that is not in it is appended and the list re-sorted.
    /// </summary>
    private List<UInt32> _dlcList;

    public SendGridView()
    {
      log.Debug("Initializing");
      //
      // Required for Windows Form Designer support
      //
      InitializeComponent();
      // Runs after InitializeComponent because it uses the columns and binding sources created
      // there.
      MyInitializeComponen();
    }

    private void MyInitializeComponen()
    {
			_sendCanMessageList = new BindingList<SendCanMessageDataGridItem>();
      _sendCanMessageList.AllowNew = true;

      // Columns are not generated from the item's properties; only the designer columns appear,
      // each bound through its DataPropertyName.
      ui_senddataGridView.AutoGenerateColumns = false;
      // The number columns of both grids parse their edits through CellParsing.
      foreach (DataGridViewTextBoxColumn column in new[] { ui_IdentifierColumn, ui_CycleTimeColumn, ui_burstColmun,
        ui_data00Column, ui_data01Column, ui_data02Column, ui_data3Column, ui_data4Column, ui_data05Column,
        ui_data06Column, ui_data07Column, ui_RawValueColumn })
        column.CellTemplate = new ParsingTextBoxCell { MaxInputLength = column.MaxInputLength };
      // The grid is bound only after the templates are swapped, so the rows it creates from the
      // column templates are already ParsingTextBoxCell.
      ui_senddataGridView.DataSource = _sendCanMessageList;

      // This leaves the grid's new row at the end; loops that run to Rows.Count - 1 skip it.
      ui_senddataGridView.AllowUserToAddRows = true;

      ui_dgSignalsGridView.AutoGenerateColumns = false;

      //generates the menu
      MenuItem[] menuArray = { new MenuItem("Add Message...", new EventHandler(AddMessage)),
                                      new MenuItem("Remove", new EventHandler(RemoveMessage)),
                                      new MenuItem("Remove All", new EventHandler(RemoveAll))
                                };

      _sendMenu = new MenuItem("&Send");
      _sendMenu.MenuItems.AddRange(
        menuArray);

      ContextMenu contextMenu = new ContextMenu();
      foreach (MenuItem menuItem in menuArray)
      {
        // A MenuItem can belong to only one menu, so the context menu gets clones; CloneMenu
        // carries the Click handlers over, so both menus call the same methods.
        contextMenu.MenuItems.Add(menuItem.CloneMenu());
      }

      this.ContextMenu = contextMenu;

      DlcInitialize();
      dlcListBindingSource.AllowNew = true;
    }

    /// <summary>
    /// A text cell that raises its grid's CellParsing before its edit is parsed. Mono's DataGridView
    /// never raises that event, so the grids' number base and parsing rules would not apply.
    /// </summary>
    private class ParsingTextBoxCell : DataGridViewTextBoxCell
    {
      /// <summary>
      /// Builds CellParsing arguments from the cell's position, the typed value and its ValueType,
      /// raises the event, and returns the handler's result if it took over.
      /// </summary>
      public override object ParseFormattedValue(object formattedValue, DataGridViewCellStyle cellStyle,
        TypeConverter formattedValueTypeConverter, TypeConverter valueTypeConverter)
      {
        DataGridViewCellParsingEventArgs e = new DataGridViewCellParsingEventArgs(RowIndex, ColumnIndex, formattedValue, ValueType, cellStyle);
        // OnCellParsing is protected on DataGridView, so it is reached through reflection on the
        // owning grid; it raises the CellParsing handlers registered in InitializeComponent.
        typeof(DataGridView).GetMethod("OnCellParsing", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(DataGridView, new object[] { e });
        // Example: in hex base the identifier text "1A" comes back from the handler as 26u with
        // ParsingApplied set and is returned as is. A valid burst "5" leaves ParsingApplied unset,
        // so the default conversion turns it into the column's value type.
        return e.ParsingApplied ? e.Value : base.ParseFormattedValue(e.Value, cellStyle, formattedValueTypeConverter, valueTypeConverter);
      }
    }

    /// <summary>
    /// Resets the DLC choices to 0 to 8 and rebinds them. It runs at start and from ClearData, so
    /// DLCs added from databases are dropped again.
    /// </summary>
    private void DlcInitialize()
    {
      // if no dbc file is loaded there is still need for dlc selection
      _dlcList = new List<uint> { 0, 1, 2, 3, 4, 5, 6, 7, 8 };
      _dlcList.Sort();
      dlcListBindingSource.DataSource = _dlcList;
    }


    /// <summary>
    /// Shows AddSignalDBCForm modally and adds a row only when the form leaves exactly one message
    /// in the list. With zero or several, the list stays as it was, but the refresh steps at the
    /// end still run.
    /// </summary>
    protected void AddMessage(object sender, EventArgs e)
    {
      log.Debug("AddMessage");

      List<DBCMessage> messages = new List<DBCMessage>();

      try
      {
        // create software channel list
        string[] swChs = new string[softwareChannelsListBindingSource.Count];
        Int32 index = 0;
        foreach (string sw in softwareChannelsListBindingSource)
        {
          swChs[index++] = sw;
        }
        //displays the addSignalForm
        Form addForm = new AddSignalDBCForm(swChs, null, null, null, messages, true, false, CanCommon.SignalConfigurationView.SourceView.SendTable);
        addForm.StartPosition = FormStartPosition.CenterParent;
        addForm.ShowDialog();

        if (messages.Count == 1)
        {
          // Each row gets its own protocol engine; SendCANFrame later hands every received frame
          // to it.
          SendCanMessageDataGridItem item = new SendCanMessageDataGridItem(new J1939ProtocolEngine());
          CanCommon.DBCMessage msgBase = messages[0];

          // Id, DLC and flags are set before CreateSignalList, and UpdateData runs after it, the
          // same order used when loading and in AddDataBaseData.
          item.SoftwareChannel = msgBase.SoftwareChannel;
          item.CanId_32bit = ((DBCMessage)msgBase).ICANID_32bit;
          item.isExtended = ((DBCMessage)msgBase).IsExtendedId;
          item.MessageName = ((DBCMessage)msgBase).STRMESSAGE;
          item.Comments = ((DBCMessage)msgBase).STRCOMMENT;
          item.Dlc = ((DBCMessage)msgBase).Dlc;
          item.CreateSignalList();
          item.UpdateData();

          // The edit is dropped and the grid unbound while the list and DLC choices change; it is
          // bound again once the item is in.
          ui_senddataGridView.CancelEdit();
          ui_senddataGridView.DataSource = null;

          // A combo cell only shows values found in its list, so a database DLC outside 0 to 8 is
          // appended first.
          if (!dlcListBindingSource.Contains(((DBCMessage)msgBase).Dlc))
          {
            dlcListBindingSource.Add(((DBCMessage)msgBase).Dlc);
            _dlcList.Sort();
          }

          _sendCanMessageList.Add(item);
          // Refreshes the channel drop-down items for the rebuilt rows.
          softwareChannelsListBindingSource.ResetBindings(true);

          ui_senddataGridView.DataSource = _sendCanMessageList;
        }

        // RowCount includes the new row; its bound item is null there, so MultiplexorIndicator
        // skips it.
        MultiplexorIndicator(ui_senddataGridView.RowCount);   // Coloring data bytes
        CheckFDFandRTR();
        TextBoxGreyOut();
        setSendButtonStates();
        disableSoftwareChannelDropDownMenu();
      } 
      catch(System.NullReferenceException exp)
      {
        // Only a NullReferenceException is caught and logged; other exceptions leave the method.
        log.Error("AddMessage", exp);
      }
    }

    /// <summary>
    /// Colors the data-byte cells that hold multiplexor signals of each row's database message. The
    /// first byte cell is found from the DLC column plus start bit / 8, and the cell count from the
    /// bit offset inside that byte plus the length, rounded up.
    /// </summary>
    protected void MultiplexorIndicator(int rowCount)
    {
      SendCanMessageDataGridItem item;

      // iterate rows
      for (Int32 row = 0; row < rowCount; row++)
      {
        // find item of grid row
        item = ui_senddataGridView.Rows[row].DataBoundItem as SendCanMessageDataGridItem;

        if (item != null)
        {
          // get signals from data base
          foreach (CSignalObject signal in CanCommon.DataBasesManager.Instance.GetMessageFromMessageList(item.CanId_32bit, item.SoftwareChannel).SIGNALOBJLIST)
          {
            Int32 multiplexorColNum;
            Int32 bitStartLocCol;
            Int32 numOfCol;

            if (signal.isMultiPlextor) // MP or MI
            {
              // With the DLC column at index 9 and start bit 16, the first colored cell is 9 + 2 +
              // 1 = 12, which is data byte 2.
              multiplexorColNum = ui_senddataGridView.Columns["ui_dlcColumn"].Index + signal.iStartBit / 8 + 1;

              if (signal.iFormat == 0)   // Intel
              {
                // Intel example: start bit 16 and length 4 give (25 - 4) % 8 = 5. Then (5 + 4) / 8
                // = 1 with a remainder, so two cells (12 and 13) are colored.
                bitStartLocCol = (((signal.iStartBit + 8) + 1) - (signal.iLength % 8)) % 8;
                numOfCol = signal.iStartBit / 8;
              }
              else // Motorolla
              {
                // Motorola example: start bit 16 gives offset 0, and length 4 then needs (0 + 4) /
                // 8 = 0, plus one for the remainder, so one cell.
                bitStartLocCol = signal.iStartBit % 8;
                numOfCol = signal.iStartBit / 8;
              }

              Int32 colors = (bitStartLocCol + signal.iLength) / 8;
              if (((bitStartLocCol + signal.iLength) % 8) != 0)
                colors++;

              for (Int32 i = 0; i < colors; i++)
              {
                // Colors are only set here. AddDataBaseData sets a row's data cells back to the
                // window color before it colors again.
                ui_senddataGridView.Rows[row].Cells[multiplexorColNum + i].Style.BackColor = ColorTranslator.FromHtml("#64BAFF");            // Set cell background color
              }
            }
          }
        }
      }
    }

    /// <summary>
    /// Stops and removes the items of the selected rows. MultiSelect is off, so at most one row is
    /// selected; the new row has no item and is skipped.
    /// </summary>
    protected void RemoveMessage(object sender, EventArgs e)
    {
      log.Debug("RemoveMessage");

      DataGridViewSelectedRowCollection rows = ui_senddataGridView.SelectedRows;

      if (rows.Count > 0)
      {
        System.Collections.IEnumerator myEnumerator = rows.GetEnumerator();
        // The first MoveNext cannot fail because Count was checked, which lets a do-while handle
        // the first row.
        myEnumerator.MoveNext();
        do
        {
          SendCanMessageDataGridItem item = ((DataGridViewRow)myEnumerator.Current).DataBoundItem as SendCanMessageDataGridItem;
          if (item != null)
          {
            // The row's sender is stopped before the row is removed, so nothing keeps sending for
            // a row that is gone. The item leaves the bound list, which takes its row with it.
            item.StopSend();
            _sendCanMessageList.Remove(item);
          }
        } while (myEnumerator.MoveNext());
      }
    }

    protected void RemoveAll(object sender, EventArgs e)
    {
      // Only a Yes answer clears; ClearData also stops every sender.
      if(MessageBox.Show("Are you sure you want to remove all messages ?", "Warning!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
      {
        ClearData();
      }
    }

    /// <summary>
    /// Handed to an item's StartSend when its Send button is pressed; this class passes it on and
    /// does not raise it here.
    /// </summary>
    public event CANLib.NewCanMsgDelegate NewCanFrameToSendEvent;
    public event CopySignalsDelegate NewCopySignalsEvent;

    /*****************************************************************************
     * ICANDataGUIInterface
     * ***************************************************************************/
    public void SendCANFrame(CANLib.CanMessageData CANMessage)
    {
      if (!CANMessage.IsInternal) // internal not supported
      {
        foreach (SendCanMessageDataGridItem item in _sendCanMessageList)
        {
          item.ProtocolEngine.ProcessNewCanFrame(CANMessage);
        }
      }
    }
    public void SendCANBusStatistic(CanBusStatisticInfo CANBusStatisticInfo)
    {
    }
    /// <summary>
    /// Returns the same menu instance on every call; SetMenuItemVisible toggles its visibility.
    /// </summary>
    public MenuItem GetContextMenu()
    {
      return _sendMenu;
    }

    /// <summary>
    /// Last bus state given to SetCtrlOnOffBusState; Send buttons can only be enabled while it is
    /// true.
    /// </summary>
    private bool _isOnBus;
    /// <summary>
    /// Per-channel device activity flags indexed by channel number, set by SetActiveDevices.
    /// </summary>
    private bool[] _isActiveDevices;
    public void SetCtrlOnOffBusState(bool isOnBus)
    {
      if (!isOnBus)
      {
        // Going off the bus stops every sender before the button states are recomputed, so no row
        // keeps sending with a locked button.
        KillAllSendingThreads();
      }
      _isOnBus = isOnBus;
      setSendButtonStates();

      // The repaint lets CellPainting draw the now locked or unlocked buttons and checkboxes.
      ui_senddataGridView.Invalidate(); // redraw send and sendbutton columns
    }

    public void SetFDFormatindicator(bool[] setFDf)
    {
      _setFDF = setFDf;
    }

    public void SetActiveDevices(bool[] isActiveDevices)
    {
      _isActiveDevices = isActiveDevices;
    }

    public void SetAvailableChannels(string[] availableChannels)
    {
      // The open edit is cancelled first so a channel editor does not write an item from the list
      // being replaced.
      ui_senddataGridView.CancelEdit();

      softwareChannelsListBindingSource.Clear();

      for (Int32 chn = 0; chn < availableChannels.Length; chn++)
      {
        softwareChannelsListBindingSource.Add(availableChannels[chn]);
      }
      // ResetBindings(true) makes the channel combo cells pick up the new items.
      softwareChannelsListBindingSource.ResetBindings(true);

      // Reassigning the data source rebinds the rows against the new channel list.
      ui_senddataGridView.DataSource = _sendCanMessageList;

      CheckFDFandRTR();    // Grey out CAN FD features depending have user selected CAN Fd  enabled SW Ch in checkbox
      TextBoxGreyOut();

      setSendButtonStates();
    }

    public void SetPause(bool isPaused) { }

    /// <summary>
    /// Writes one header entry per column, keyed by column type name plus column name (for example
    /// "System.Windows.Forms.DataGridViewTextBoxColumnui_IdentifierColumn"), then one
    /// can_send_frame per item in list order.
    /// </summary>
    public void GetControlConfigurationToSave(ref ConfXMLFileDef.cantrace_config conf)
    {
      for (Int32 cols = 0; cols < ui_senddataGridView.Columns.Count; cols++)
      {
        String columnName = ui_senddataGridView.Columns[cols].GetType().ToString() +
                             ui_senddataGridView.Columns[cols].Name;
        Int32 columnWidth = ui_senddataGridView.Columns[cols].Width;
        // The comments column is always stored with width 200, whatever its width on screen.
        if (ui_senddataGridView.Columns[cols].Name == "ui_CommentsColumn")
          columnWidth = 200;
        conf._sendtabframe._headerColumnList.Add(columnName, new ConfXMLFileDef.HeaderColumn(columnName, 0, columnWidth));
      }

      // All eight data bytes are stored regardless of DLC, and the channel is stored twice, as
      // ChannelNumber and as Channel.
      for (int row = 0; row < _sendCanMessageList.Count; row++)
      {     
          ConfXMLFileDef.can_send_frame cansendframe = new ConfXMLFileDef.can_send_frame();
          SendCanMessageDataGridItem item = _sendCanMessageList[row];
          cansendframe.ChannelNumber = item.SoftwareChannel;
          cansendframe.Id_32bit = item.CanId_32bit;
          // Convert.ToByte throws OverflowException for a DLC above 255.
          cansendframe.DLC = Convert.ToByte(item.Dlc);
          cansendframe.Extended = item.isExtended;
          cansendframe.RTR = item.isRemoteFrame;
          cansendframe.FDF = item.isFDFormatindicator;
          cansendframe.BRS = item.isBitRateSwitch;
          cansendframe.Burst = item.Burst;
          cansendframe.Comment = item.Comments;
          cansendframe.Intervall = item.Intervall;
          cansendframe._data.DATA_0 = item.CanData[0];
          cansendframe._data.DATA_1 = item.CanData[1];
          cansendframe._data.DATA_2 = item.CanData[2];
          cansendframe._data.DATA_3 = item.CanData[3];
          cansendframe._data.DATA_4 = item.CanData[4];
          cansendframe._data.DATA_5 = item.CanData[5];
          cansendframe._data.DATA_6 = item.CanData[6];
          cansendframe._data.DATA_7 = item.CanData[7];
          cansendframe.Channel = item.SoftwareChannel;
          cansendframe.TXRX = item.TXRX;

          conf._sendtabframe.cansendframeList.Add(cansendframe);     
      }
    }

    /// <summary>
    /// Replaces all rows with those in the configuration. ClearData runs first, which stops every
    /// sender and resets the DLC choices before anything is added.
    /// </summary>
    public void SetLoadedConfigurationToControl(ref ConfXMLFileDef.cantrace_config conf)
    {
      ClearData();

      try
      {
        // Only the message name column's width is restored. A column missing from the saved
        // headers throws KeyNotFoundException, which ends the loop quietly and leaves the
        // remaining columns as they are.
        for (Int32 cols = 0; cols < ui_senddataGridView.Columns.Count; cols++)
        {
          String columnName = ui_senddataGridView.Columns[cols].GetType().ToString() +
                              ui_senddataGridView.Columns[cols].Name;
          ConfXMLFileDef.HeaderColumn hColumn = conf._sendtabframe._headerColumnList[columnName];
          if (ui_senddataGridView.Columns[cols].Name == "ui_MessageNameColumn")
            ui_senddataGridView.Columns[cols].Width = hColumn.COLUMNWIDTH; 
        }
      }
      catch (System.Collections.Generic.KeyNotFoundException)
      { }
      catch (System.IndexOutOfRangeException)
      { }

      // The rows are added while the grid is unbound, as in AddMessage; a bound grid moves its
      // current cell with each one.
      ui_senddataGridView.DataSource = null;
      foreach(ConfXMLFileDef.can_send_frame msg in conf._sendtabframe.cansendframeList)
      {       
          // Fields are copied one to one. Channel is assigned after ChannelNumber, so the value
          // stored as Channel decides the row's channel.
          SendCanMessageDataGridItem item = new SendCanMessageDataGridItem(new J1939ProtocolEngine());
          item.SoftwareChannel = msg.ChannelNumber;
          item.CanId_32bit = Convert.ToUInt32(msg.Id_32bit);
          item.Dlc = Convert.ToUInt32(msg.DLC);
          item.CanData[0] = msg._data.DATA_0;
          item.CanData[1] = msg._data.DATA_1;
          item.CanData[2] = msg._data.DATA_2;
          item.CanData[3] = msg._data.DATA_3;
          item.CanData[4] = msg._data.DATA_4;
          item.CanData[5] = msg._data.DATA_5;
          item.CanData[6] = msg._data.DATA_6;
          item.CanData[7] = msg._data.DATA_7;
          item.isExtended = msg.Extended;
          item.isRemoteFrame = msg.RTR;
          item.isFDFormatindicator = msg.FDF;
          item.isBitRateSwitch = msg.BRS;
          item.Burst = msg.Burst;
          item.Comments = msg.Comment;
          item.Intervall = msg.Intervall;
          
          item.SoftwareChannel = msg.Channel;
          item.TXRX = msg.TXRX;

          // The name is not stored in the configuration; it is looked up again by id and channel
          // in the loaded databases.
          item.MessageName = CanCommon.DataBasesManager.Instance.GetMessageFromMessageList(item.CanId_32bit, item.SoftwareChannel).STRMESSAGE;           // Get string name

          // As in AddMessage, a DLC outside the drop-down list is added so the combo cell can show
          // it.
          if (!dlcListBindingSource.Contains(item.Dlc))
          {
            dlcListBindingSource.Add(item.Dlc);
            _dlcList.Sort();
          }

          // Signals are built only after id, DLC and data bytes are in place, and UpdateData runs
          // last.
          item.CreateSignalList();
          item.UpdateData();
          
          _sendCanMessageList.Add(item);
      }
      ui_senddataGridView.DataSource = _sendCanMessageList;
      // Binding opens the current cell's editor; Mono's channel drop-down shows the list's first
      // item there and would write it when the grid binds again, so that editor is closed unused.
      ui_senddataGridView.CancelEdit();

      // The same refresh sequence as after AddMessage, now for every loaded row.
      MultiplexorIndicator(ui_senddataGridView.RowCount);
      CheckFDFandRTR();
      TextBoxGreyOut();
      setSendButtonStates();
    }

    /// <summary>
    /// This view offers no DBC signal list to the host: the query answers false and the getter
    /// returns null.
    /// </summary>
    public bool IsContainingDBCSignalList()
    {
      return false;
    }

    public System.Collections.Generic.List<CanCommon.DBCSignal> GetDBCSignalList()
    {
      return null;
    }

    public void SetDBCSignalList(System.Collections.Generic.List<CanCommon.DBCSignal> signalList)
    {
    }

    public void SetMenuItemVisible(Boolean value)
    {
      _sendMenu.Visible = value;
    }

    public String GetStatusBarInfo()
    {
      return String.Empty;
    }

    public void SetCounter(CanCommon.StatisticCounter _statisticCounter)
    {
    }

    public void RefreshControlData()
    {
    }

    /// <summary>
    /// Empties the message list. Every sender is stopped first, so no running item is dropped from
    /// the list while still sending.
    /// </summary>
    public void ClearData()
    {
      foreach (SendCanMessageDataGridItem item in _sendCanMessageList)
      {
        item.StopSend();
      }

      _sendCanMessageList.Clear();

      DlcInitialize();

      // After the clear, the only row left is the grid's new row, and its Send cell is locked.
      ui_senddataGridView.Rows[0].Cells["ui_sendButtonColumn"].ReadOnly = true;
      // Unbinding the signal grid removes the signals of the cleared rows.
      ui_dgSignalsGridView.DataSource = null;
    }

    public void SetControlListHandle(CanCommon.ControlListDelegate getControlList) { }

    /// <summary>
    /// 16 selects the hex format "X" and any other value the decimal format "D" for the identifier,
    /// data and raw value columns; for example 26 shows as "1A" or "26". The raw value column is
    /// also formatted per cell in ui_dgSignalsGridView_CellFormatting.
    /// </summary>
    public void SetNumberBase(Int32 value)
    {
      if (value == 16)      // HEX
      {
        ui_IdentifierColumn.DefaultCellStyle.Format = "X";
        ui_data00Column.DefaultCellStyle.Format = "X";
        ui_data01Column.DefaultCellStyle.Format = "X";
        ui_data02Column.DefaultCellStyle.Format = "X";
        ui_data3Column.DefaultCellStyle.Format = "X";
        ui_data4Column.DefaultCellStyle.Format = "X";
        ui_data05Column.DefaultCellStyle.Format = "X";
        ui_data06Column.DefaultCellStyle.Format = "X";
        ui_data07Column.DefaultCellStyle.Format = "X";
        ui_RawValueColumn.DefaultCellStyle.Format = "X";
      }
      else                  // DEC
      {
        ui_IdentifierColumn.DefaultCellStyle.Format = "D";
        ui_data00Column.DefaultCellStyle.Format = "D";
        ui_data01Column.DefaultCellStyle.Format = "D";
        ui_data02Column.DefaultCellStyle.Format = "D";
        ui_data3Column.DefaultCellStyle.Format = "D";
        ui_data4Column.DefaultCellStyle.Format = "D";
        ui_data05Column.DefaultCellStyle.Format = "D";
        ui_data06Column.DefaultCellStyle.Format = "D";
        ui_data07Column.DefaultCellStyle.Format = "D";
        ui_RawValueColumn.DefaultCellStyle.Format = "D";
      }
      // Stored for the CellParsing and CellFormatting handlers; both grids are then repainted so
      // displayed values switch base at once.
      _numBase = value;
      ui_senddataGridView.Invalidate();
      ui_dgSignalsGridView.Invalidate();
    }

    public String getName()
    {
      return String.Empty;
    }

    /// <summary>
    /// Stops every item's sender; SetCtrlOnOffBusState calls it when the bus goes off.
    /// </summary>
    public void KillAllSendingThreads()
    {
      foreach (SendCanMessageDataGridItem item in _sendCanMessageList)
      {
        item.StopSend();
      }
    }

    private static ILog log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);

    /// <summary>
    /// Toggles sending for a row when its Send button cell is clicked. Header clicks (row -1) and
    /// the new row are ignored, as is a locked Send cell.
    /// </summary>
    private void ui_senddataGridView_CellContentClick(object sender, DataGridViewCellEventArgs e)
    {
      if (e.RowIndex == -1)
        return;

      if (e.RowIndex == ui_senddataGridView.NewRowIndex)
        return;

      try
      {
        if (e.ColumnIndex == ui_senddataGridView.Columns["ui_sendButtonColumn"].Index)
        {
          SendCanMessageDataGridItem tmpapd = ui_senddataGridView.CurrentRow.DataBoundItem as SendCanMessageDataGridItem;

          if (ui_senddataGridView.Rows[e.RowIndex].Cells["ui_sendButtonColumn"].ReadOnly)
            return;

          // A running item is only told to stop here; the button's look is restored by
          // MessageStoppedSending when the item calls back.
          if (tmpapd.SendingActivated == true)
          {
            tmpapd.StopSend();
          }
          else
          {
            // Before starting, the button turns to a fixed highlight color and reads "Stop", and
            // the channel cell is locked and greyed, so the channel cannot change while the row
            // sends.
            ui_senddataGridView.Rows[e.RowIndex].Cells["ui_sendButtonColumn"].Style.BackColor = ColorTranslator.FromHtml("#80B361");
            ui_senddataGridView.Rows[e.RowIndex].Cells["ui_sendButtonColumn"].Value = "Stop";
            ui_senddataGridView.Rows[e.RowIndex].Cells["ui_sendButtonColumn"].Selected = false;

            ui_senddataGridView.Rows[e.RowIndex].Cells["ui_SoftwareChannelColmun"].ReadOnly = true;
            ui_senddataGridView.Rows[e.RowIndex].Cells["ui_SoftwareChannelColmun"].Style.BackColor = SystemColors.ButtonFace;
            ui_senddataGridView.Rows[e.RowIndex].Cells["ui_SoftwareChannelColmun"].Style.SelectionBackColor = SystemColors.ButtonFace;
            ui_senddataGridView.Rows[e.RowIndex].Cells["ui_SoftwareChannelColmun"].Style.SelectionForeColor = SystemColors.WindowText;

            // The item gets the stop callback and the outgoing-frame event; the callback finds the
            // row again by its bound item.
            tmpapd.StartSend(MessageStoppedSending, NewCanFrameToSendEvent);
          }
        }
      }
      catch(System.NullReferenceException exp)
      {
        log.Error("CellContent Click", exp);
      }
    }

    /// <summary>
    /// Callback passed to StartSend. It finds the row bound to the stopped item by reference, then
    /// restores the "Send" label and colors and unlocks the channel cell.
    /// </summary>
    private void MessageStoppedSending(SendCanMessage node)
    {
      for (int i = 0; i < ui_senddataGridView.Rows.Count; i++)
      {
        if ((ui_senddataGridView.Rows[i].DataBoundItem as SendCanMessage) == node)
        {
          ui_senddataGridView.Rows[i].Cells["ui_sendButtonColumn"].Selected = false;
          ui_senddataGridView.InvalidateCell(ui_sendButtonColumn.Index, i);
          ui_senddataGridView.Rows[i].Cells["ui_sendButtonColumn"].Style.BackColor = SystemColors.ButtonFace;
          ui_senddataGridView.Rows[i].Cells["ui_sendButtonColumn"].Value = "Send";
          ui_senddataGridView.Rows[i].Cells["ui_SoftwareChannelColmun"].ReadOnly = false;
          ui_senddataGridView.Rows[i].Cells["ui_SoftwareChannelColmun"].Style.BackColor = SystemColors.Window;
        }
      }
    }

    /// <summary>
    /// Turns typed text into the bound types of the message grid, using invariant culture.
    /// Identifier and data-byte text that does not parse becomes 0 instead of raising an error.
    /// Burst and cycle are replaced only when they are not integers, as 1 and 0; valid text goes on
    /// to the default conversion.
    /// </summary>
    private void ui_senddataGridView_CellParsing(object sender, DataGridViewCellParsingEventArgs e)
    {
      char[] charsToTrim = { '0', 'x', 'X'};
      System.Globalization.CultureInfo provider = System.Globalization.CultureInfo.InvariantCulture;


      if (e.Value == null)
        return;

      try
      {
        if (ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_IdentifierColumn")
        {
          UInt32 result;
          if (_numBase == 16)
          {
            // Leading '0', 'x' and 'X' are trimmed before the hex parse. For example "0x1F"
            // becomes "1F", which is 31, and "0" becomes an empty string, which fails and also
            // yields 0.
            if (UInt32.TryParse(e.Value.ToString().TrimStart(charsToTrim), System.Globalization.NumberStyles.HexNumber, provider, out result))
              e.Value = result;
            else
              e.Value = (UInt32)0;
          }
          else
          {
            // In decimal, a negative or too large identifier such as "-1" fails UInt32 parsing and
            // becomes 0.
            if (UInt32.TryParse(e.Value.ToString(), System.Globalization.NumberStyles.Integer, provider, out result))
              e.Value = result;
            else
              e.Value = (UInt32)0;
          }

          e.ParsingApplied = true;
        }

        if (ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_data00Column" ||
              ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_data01Column" ||
              ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_data02Column" ||
              ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_data3Column" ||
              ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_data4Column" ||
              ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_data05Column" ||
              ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_data06Column" ||
              ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_data07Column")
        {
          byte result;
          if (_numBase == 16)
          {
            // A value that does not fit a byte fails the parse and becomes 0; for example hex
            // "1FF" or decimal "300".
            if (byte.TryParse(e.Value.ToString().TrimStart(charsToTrim), System.Globalization.NumberStyles.HexNumber, provider, out result))
              e.Value = result;
            else
              e.Value = (byte)0;
          }
          else
          {
            if (byte.TryParse(e.Value.ToString(), System.Globalization.NumberStyles.Integer, provider, out result))
              e.Value = result;
            else
              e.Value = (byte)0;
          }

          e.ParsingApplied = true;
        }
        if (ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_burstColmun")
        {
          int result;
          if (!int.TryParse(e.Value.ToString(), out result))
          {
            e.Value = 1;
            e.ParsingApplied = true;
          }
        }
        if (ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_CycleTimeColumn")
        {
          int result;
          if (!int.TryParse(e.Value.ToString(), out result))
          {
            e.Value = 0;
            e.ParsingApplied = true;
          }
        }
      }
      catch (FormatException exp)
      {
        log.Error("CellParsing " + e.Value?.ToString(), exp);
        // When a FormatException is caught, leaving ParsingApplied false hands the value to the
        // default conversion.
        e.ParsingApplied = false;
      }
    }

    /// <summary>
    /// Keeps the signal grid bound to the selected message, and switches edit-on-enter off while a
    /// whole row is selected.
    /// </summary>
    private void ui_senddataGridView_SelectionChanged(object sender, EventArgs e)
    {
      SendCanMessageDataGridItem item = null;
      DataGridViewRow theCurrentRow = ui_senddataGridView.CurrentRow;
      if (theCurrentRow != null)
      {
        if (theCurrentRow.Selected)
        {
          if (ui_senddataGridView.EditMode == DataGridViewEditMode.EditOnEnter)
          {
            // When a row header selects the whole row, the grid would open an editor on entry, so
            // editing waits for a keystroke or F2 until a single cell is current again.
            _dataGridViewEditsuspended = true;

            ui_senddataGridView.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2;
            ui_senddataGridView.EndEdit();
          }
        }
        else if (_dataGridViewEditsuspended)
        {
          ui_senddataGridView.EditMode = DataGridViewEditMode.EditOnEnter; 
          _dataGridViewEditsuspended = false;
        }
      }

      // With one cell or one row selected, the signal grid shows that row's signals; the new row
      // has no item, so the signal grid is emptied.
      if (ui_senddataGridView.SelectedCells.Count == 1)
      {
        item = ui_senddataGridView.Rows[ui_senddataGridView.SelectedCells[0].RowIndex].DataBoundItem as SendCanMessageDataGridItem;

        if (item != null)
        {
          ui_dgSignalsGridView.DataSource = item.SignalList;
        }
        else
        {
          ui_dgSignalsGridView.DataSource = null;
          ui_dgSignalsGridView.Rows.Clear();
        }
      }
      else if (ui_senddataGridView.SelectedRows.Count == 1)
      {
        item = ui_senddataGridView.Rows[ui_senddataGridView.SelectedRows[0].Index].DataBoundItem as SendCanMessageDataGridItem;

        if (item != null)
        {
          ui_dgSignalsGridView.DataSource = item.SignalList;
        }
        else
        {
          ui_dgSignalsGridView.DataSource = null;
          ui_dgSignalsGridView.Rows.Clear();
        }
      }

      if ((ui_senddataGridView.SelectedRows.Count == 1) || (ui_senddataGridView.SelectedCells.Count == 1))
      {
        if ((ui_dgSignalsGridView.DataSource != null) && (item != null))
        {
          // The signals are recomputed only when a message is bound to the signal grid.
          item.UpdateData();
        }
      }
    }
    /// <summary>
    /// Reacts to committed cell edits column by column. More than one branch can run: a channel
    /// edit runs the channel branch and then the database lookup, and an FDF edit runs the FDF
    /// branch and then the lookup.
    /// </summary>
    private void ui_senddataGridView_CellValueChanged(object sender, DataGridViewCellEventArgs e)
    {
      // FDFormatIndicator check box
      if (ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_FDFormatIndicator" && ui_senddataGridView.Rows[e.RowIndex].Cells["ui_FDFormatIndicator"].Value != null)
      {
        // CAN Fd enabled -> these non-applicable to CAN FD
        if ((Boolean)(ui_senddataGridView.Rows[e.RowIndex].Cells["ui_FDFormatIndicator"].Value))
        {
          // With FDF set, RTR is cleared and locked and BRS unlocked; with FDF cleared, the
          // reverse.
          SetRTREnabled(e.RowIndex, false);
          SetBRSEnabled(e.RowIndex, true);
        }
        else
        {
          SetRTREnabled(e.RowIndex, true);
          SetBRSEnabled(e.RowIndex, false);
        }

        // redraw both columns
        ui_senddataGridView.InvalidateCell(ui_senddataGridView["ui_remoteFrame", e.RowIndex]);
        ui_senddataGridView.InvalidateCell(ui_senddataGridView["ui_BitRateSwitch",e.RowIndex]);
      }

      // software channel checkbox
      if (ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_SoftwareChannelColmun")
      {
        // Set true if selected SW Channel has CAN FD enabled
        if (_setFDF[Convert.ToInt32(ui_senddataGridView[0, e.RowIndex].Value)] == false)
        {
          SetFDFEnabled(e.RowIndex, false);
        }
        else
        {
          SetFDFEnabled(e.RowIndex, true);
        }

        // allow FDF and RTR buttons to be writable again depending SW channel is CANFD or "normal" CAN
        SetBRSEnabled(e.RowIndex, false);

        ui_senddataGridView.InvalidateCell(ui_senddataGridView["ui_FDFormatIndicator", e.RowIndex]);

        bool convSuccess;
        var channelNumber = 0;
        convSuccess = Int32.TryParse(ui_senddataGridView[0, e.RowIndex].Value.ToString(), out channelNumber);
        // If the channel text does not parse, channelNumber stays 0, so the check stops at
        // channelNumber != 0 before indexing the device flags.
        bool buttonState = _isOnBus && channelNumber != 0 && _isActiveDevices[channelNumber] && convSuccess;

        toggleSendButtonState(e.RowIndex, buttonState);

        // redraw button
        ui_senddataGridView.InvalidateCell(ui_senddataGridView["ui_sendButtonColumn", e.RowIndex]);
      }

      // data columns data changed
      if (ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_data00Column" ||
        ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_data01Column" ||
        ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_data02Column" ||
        ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_data3Column" ||
        ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_data4Column" ||
        ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_data05Column" ||
        ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_data06Column" ||
        ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_data07Column" ||
        ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_burstColmun" ||
        ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_CycleTimeColumn")
      {
        // Burst and cycle are checked against their ranges before the signals are recomputed from
        // the row.
        SendCanMessageDataGridItem item = ui_senddataGridView.Rows[e.RowIndex].DataBoundItem as SendCanMessageDataGridItem;
        if (item != null)
        {
          if (ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_burstColmun")
          {
            if ((item.Burst <= 0) || (item.Burst > 100))
            {
              MessageBox.Show("Burst must have a value between 1 and 100.", "Warning!",
                              MessageBoxButtons.OK, MessageBoxIcon.Warning,
                              MessageBoxDefaultButton.Button1, (MessageBoxOptions)0);
              // Clamping example: a burst of 250 becomes 100 and 0 becomes 1. Writing the cell
              // raises this handler again, which then passes the range check.
              if (item.Burst > 100)
              {
                item.Burst = 100;
                ui_senddataGridView[e.ColumnIndex, e.RowIndex].Value = 100;
              }
              if (item.Burst <= 0)
              {
                item.Burst = 1;
                ui_senddataGridView[e.ColumnIndex, e.RowIndex].Value = 1;
              }
            }
          }
          
          if (ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_CycleTimeColumn")
          {
            if ((item.Intervall < 0) ||
                (item.Intervall > 5000000))
            {
              MessageBox.Show("Cycle must have a value between 0 and 5000000.", "Warning!",
                              MessageBoxButtons.OK, MessageBoxIcon.Warning,
                              MessageBoxDefaultButton.Button1, (MessageBoxOptions)0);
              // Cycle is clamped to the range 0 to 5000000 in the same way.
              if (item.Intervall > 5000000)
              {
                item.Intervall = 5000000;
                ui_senddataGridView[e.ColumnIndex, e.RowIndex].Value = 5000000;
              }
              if (item.Intervall < 0)
              {
                item.Intervall = 0;
                ui_senddataGridView[e.ColumnIndex, e.RowIndex].Value = 0;
              }
            }
          }
          
          
          // Runs after any clamp, so the signals see the final values; the signal grid is then
          // repainted.
          item.UpdateData();
          ui_dgSignalsGridView.Invalidate();
        }
      }

      //DataBase need to be checked
      if (ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_SoftwareChannelColmun" ||
        ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_IdentifierColumn" ||
          ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_ExtendedIdentifierColumn" ||
          ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_FDFormatIndicator" ||
          ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_BitRateSwitch"
          )
      {
        SendCanMessageDataGridItem item = ui_senddataGridView.Rows[e.RowIndex].DataBoundItem as SendCanMessageDataGridItem;
        if (item != null)
        {
          // The notice appears only when the row already has signals. MessageBoxCheck is given a
          // key path and a value name for its don't-show-again choice.
          if (item.SignalList.Count > 0)
          {
            MessageBoxCheck mbc = new MessageBoxCheck();
            mbc.Show("SOFTWARE\\RenneRa\\CANtrace\\dbcBindingCanBeLost", "DontShowAgain", DialogResult.OK, "Don't inform me this again",
              "Changing id or software channel may loose message database information. Please assure you have connected database to software channel", "Db information", MessageBoxButtons.OK, MessageBoxIcon.Information);
          }
        }
        // Runs for every change in these columns, with or without signals; it refills name, DLC
        // and signals from the databases, or clears them.
        AddDataBaseData(e.RowIndex);
      }

      if (ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_dlcColumn")
      {
        // The data columns start right after the DLC column, so byte i sits at DLC index + 1 + i.
        int dataStartIndex = e.ColumnIndex + 1;
        int dlc = Convert.ToInt32(ui_senddataGridView["ui_dlcColumn", e.RowIndex].Value);
        // A DLC above 8 unlocks all eight bytes; for example DLC 3 leaves bytes 0 to 2 editable
        // and locks 3 to 7.
        if (dlc > 8)
          dlc = 8;

        for (Int32 i = 0; i < 8; i++)
        {
          if (i < dlc)
          {
            ui_senddataGridView[dataStartIndex + i, e.RowIndex].ReadOnly = false;
          }
          else
          {
            ui_senddataGridView[dataStartIndex + i, e.RowIndex].ReadOnly = true;
          }
        }
        ui_senddataGridView.InvalidateRow(e.RowIndex);
      }
    }

    /// <summary>
    /// Logs the error context and shows the exception with column and row; the grid then handles
    /// the error with its default outcome.
    /// </summary>
    private void ui_dgSignalsGridView_DataError(object sender, DataGridViewDataErrorEventArgs e)
    {
      log.Error("Data error " + e.Context.ToString());

      MessageBox.Show(e.Exception.Message, "Error in Signal Grid Column: " + e.ColumnIndex.ToString() + " Row: " + e.RowIndex.ToString());
    }
    private void ui_senddataGridView_DataError(object sender, DataGridViewDataErrorEventArgs e)
    {
      log.Error("Data error " + e.Context.ToString());

      // A channel combo value missing from the list raises ArgumentException; the cell is then set
      // to "0" without a message box.
      if (e.Exception is ArgumentException &&
              ui_senddataGridView.Columns[e.ColumnIndex].Name == "ui_SoftwareChannelColmun")
      {
        ui_senddataGridView[e.ColumnIndex, e.RowIndex].Value = "0";
      }
      else
      {

        MessageBox.Show(e.Exception.Message, "Error in Message grid Column: " + e.ColumnIndex.ToString() + " Row: " + e.RowIndex.ToString());
      }
    }
    /// <summary>
    /// Raw and physical values depend on each other, so editing one repaints the other column (raw
    /// at index 1, phys at index 2) and the message grid's data bytes.
    /// </summary>
    private void ui_dgSignalsGridView_CellValueChanged(object sender, DataGridViewCellEventArgs e)
    {
      if (ui_dgSignalsGridView.Columns[e.ColumnIndex].Name == "ui_RawValueColumn")
      {
        ui_senddataGridView.Invalidate();
        ui_dgSignalsGridView.InvalidateColumn(2);
      }

      if (ui_dgSignalsGridView.Columns[e.ColumnIndex].Name == "ui_physValueColumn")
      {
        ui_senddataGridView.Invalidate();
        ui_dgSignalsGridView.InvalidateColumn(1);
      }
    }
    /// <summary>
    /// Parses raw signal values with the current culture, unlike the invariant culture of the
    /// message grid. Float and double signals skip the default conversion and keep the typed value;
    /// integer signals parse as UInt64 in the chosen base, and invalid text becomes 0.
    /// </summary>
    private void ui_dgSignalsGridView_CellParsing(object sender, DataGridViewCellParsingEventArgs e)
    {
      char[] charsToTrim = { '0', 'x', 'X'};
      System.Globalization.CultureInfo provider = System.Globalization.CultureInfo.CurrentCulture;

      if (e.Value == null)
        return;
      
      try
      {
        if (ui_dgSignalsGridView.Columns[e.ColumnIndex].Name == "ui_RawValueColumn")
        {
          if ((((SendCanSignalDataGridItem)ui_dgSignalsGridView.Rows[e.RowIndex].DataBoundItem).ValueType == typeof(Double)) ||
            (((SendCanSignalDataGridItem)ui_dgSignalsGridView.Rows[e.RowIndex].DataBoundItem).ValueType == typeof(Single)))
          {
            e.ParsingApplied = true;
          }
          else
          {
            UInt64 result;
            if (_numBase == 16)
            {
              // The same trim as in the message grid: "0xFF" parses as hex FF, which is 255.
              if (UInt64.TryParse(e.Value.ToString().TrimStart(charsToTrim), System.Globalization.NumberStyles.HexNumber, provider, out result))
                e.Value = result;
              else
                e.Value = (UInt64)0;
            }
            else
            {
              if (UInt64.TryParse(e.Value.ToString(), System.Globalization.NumberStyles.Integer, provider, out result))
                e.Value = result;
              else
                e.Value = (UInt64)0;
            }

            e.ParsingApplied = true;
          }
        }
      }
      catch (FormatException exp)
      {
        log.Debug("Cell parsing" + e.Value?.ToString(), exp);
        e.ParsingApplied = false;
      }
    }
    /// <summary>
    /// Formats the raw value column (index 1) per row. Float and double signals use "G"; integer
    /// signals use "D" only when the base is 10 and "X" otherwise, so 255 shows as "255" or "FF".
    /// </summary>
    private void ui_dgSignalsGridView_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
    {
      if (e.ColumnIndex == 1)
      {
        if ((((SendCanSignalDataGridItem)ui_dgSignalsGridView.Rows[e.RowIndex].DataBoundItem).ValueType == typeof(Double)) ||
          (((SendCanSignalDataGridItem)ui_dgSignalsGridView.Rows[e.RowIndex].DataBoundItem).ValueType == typeof(Single)))
        {
          e.CellStyle.Format = "G";
        }
        else
        {
          if (_numBase == 10)
          {
            e.CellStyle.Format = "D";
          }
          else
          {
            e.CellStyle.Format = "X";
          }
        }
      }
    }

    /// <summary>
    /// Fills a row from the database message found by its id and channel. A non-empty message name
    /// counts as found; otherwise the name and the signal list are cleared. Each data cell's color
    /// is reset first, so old multiplexor colors do not stay.
    /// </summary>
    private void AddDataBaseData(int rowIndex)
    {
      int firstDataByteIndex = ui_senddataGridView.Columns["ui_data00Column"].Index;

      for (Int32 i = firstDataByteIndex; i < firstDataByteIndex + 8; i++)
      {
        ui_senddataGridView.Rows[rowIndex].Cells[i].Style.BackColor = SystemColors.Window;        // Set TextBox BackColors
      }

      SendCanMessageDataGridItem item = ui_senddataGridView.Rows[rowIndex].DataBoundItem as SendCanMessageDataGridItem;

      if (item != null)
      {
        var msgBase = CanCommon.DataBasesManager.Instance.GetMessageFromMessageList(item.CanId_32bit, item.SoftwareChannel);
        if (msgBase.STRMESSAGE != String.Empty)
        {
          if (!dlcListBindingSource.Contains(msgBase.Dlc))
          {
            // The DLC column is detached from its source while a new DLC is added, then attached
            // again to show the extended list.
            ui_dlcColumn.DataSource = null;
            dlcListBindingSource.Add(msgBase.Dlc);
            _dlcList.Sort();
            ui_dlcColumn.DataSource = dlcListBindingSource;

          }
          // Written only when it changes: its CellValueChanged runs this method again, and Mono
          // raises that also for an equal value.
          if (!msgBase.IsExtendedId.Equals(ui_senddataGridView["ui_ExtendedIdentifierColumn", rowIndex].Value))
            ui_senddataGridView["ui_ExtendedIdentifierColumn", rowIndex].Value = msgBase.IsExtendedId;
          ui_senddataGridView["ui_MessageNameColumn", rowIndex].Value = msgBase.STRMESSAGE;  // Change MessageName
          ui_senddataGridView["ui_CommentsColumn", rowIndex].Value = msgBase.STRCOMMENT;
          // Writing the DLC raises CellValueChanged, whose DLC branch locks the data bytes beyond
          // it.
          ui_senddataGridView["ui_dlcColumn", rowIndex].Value = msgBase.Dlc;
          item.CreateSignalList();
          item.UpdateData();
          MultiplexorIndicator(ui_senddataGridView.RowCount);   // Coloring data bytes
          ui_dgSignalsGridView.DataSource = item.SignalList;
          // Marking the current cell dirty raises CurrentCellDirtyStateChanged, which commits the
          // edit for the commit columns.
          ui_senddataGridView.NotifyCurrentCellDirty(true);
        }
        else
        {
          item.MessageName = "";
          item.SignalList = new BindingList<SendCanSignalDataGridItem>();
          ui_senddataGridView.InvalidateRow(rowIndex);
        }
      }
    }

    private void CheckDbcBindings()
    {
    }

    /// <summary>
    /// Double-clicking the message name lets the user pick a database message for an existing row,
    /// whose channel, id and extended flag are then written into its cells.
    /// </summary>
    private void ui_senddataGridView_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
    {
      //Check if row is valid
      if (e.RowIndex == -1)
        return;

      List<DBCMessage> messages = new List<DBCMessage>();

      try
      {
        //Checks that the doubleklick happened in the correct column
        if (e.ColumnIndex == ui_senddataGridView.Columns["ui_MessageNameColumn"].Index)
        {
          // create software channel list
          string[] swChs = new string[softwareChannelsListBindingSource.Count];
          Int32 index = 0;
          foreach (string sw in softwareChannelsListBindingSource)
          {
            swChs[index++] = sw;
          }
          // displays the addSignalForm
          AddSignalDBCForm addForm = new AddSignalDBCForm(swChs, null, null, null, messages, true, false, CanCommon.SignalConfigurationView.SourceView.SendTable);
          addForm.ShowDialog(this);

          if (messages.Count == 1)
          {
            DBCMessage newMessage = messages[0];

            // Each of these writes raises CellValueChanged, which runs the channel branch and
            // database lookup on its own.
            ui_senddataGridView["ui_SoftwareChannelColmun", e.RowIndex].Value = newMessage.SoftwareChannel.ToString();
            ui_senddataGridView["ui_IdentifierColumn", e.RowIndex].Value = ((DBCMessage)newMessage).ICANID_32bit;
            ui_senddataGridView["ui_ExtendedIdentifierColumn", e.RowIndex].Value = ((DBCMessage)newMessage).IsExtendedId; 
            
            // Moving to column 0 and marking it dirty makes CurrentCellDirtyStateChanged commit
            // there, because column 0 is one of the commit columns.
            ui_senddataGridView.CurrentCell = ui_senddataGridView[0, e.RowIndex];
            ui_senddataGridView.NotifyCurrentCellDirty(true);

            AddDataBaseData(e.RowIndex);
            // The same move and commit after AddDataBaseData push its writes through as well.
            ui_senddataGridView.CurrentCell = ui_senddataGridView[0, e.RowIndex];
            ui_senddataGridView.NotifyCurrentCellDirty(true);
          }
        }
      }
      catch (System.NullReferenceException exp)
      {
        log.Error("Cell mouse click", exp);
      }
    }

    public event CanCommon.RequireChipStateDelegate RequireChipStateEvent;

    /// <summary>
    /// The row's sender is stopped before the grid deletes the row.
    /// </summary>
    private void ui_senddataGridView_UserDeletingRow(object sender, DataGridViewRowCancelEventArgs e)
    {
        log.Debug("Send grid view deleting row");
        (e.Row.DataBoundItem as SendCanMessageDataGridItem).StopSend();
    }

    /// <summary>
    /// Custom painting chosen by column index in the designer's order (RTR 4, FDF 5, BRS 6, data
    /// bytes 10 to 17, Send 18), so reordering the columns shifts these numbers. Cells that are not
    /// read-only fall back to default painting.
    /// </summary>
    private void ui_senddataGridView_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
    {
      if (e.RowIndex >= 0) // every row other than header
      {
        if (e.ColumnIndex == 4) // RTR culomn
        {
          e.Handled = CheckBoxPaint(4, e.RowIndex, e);
        }
        else if(e.ColumnIndex == 5) // FDF column
        {
          e.Handled = CheckBoxPaint(5,e.RowIndex, e);
        }
        else if (e.ColumnIndex == 6) // BRS column
        {
          e.Handled = CheckBoxPaint(6, e.RowIndex, e);
        }
        else if (e.ColumnIndex >= 10 && e.ColumnIndex <= 17)  // Date Bytes
        {
          e.Handled = CheckBoxPaint(e.ColumnIndex, e.RowIndex, e);
        }
        else if (e.ColumnIndex == 18) // SEND button
        {
          e.Handled = ButtonPaint(e.ColumnIndex, e.RowIndex, e);
        }
      }
    }

    /// <summary>
    /// Locks or unlocks the FDF checkbox of one row.
    /// </summary>
    private void SetFDFEnabled(int row, bool enabled)
    {
      if (enabled)
      {
        ui_senddataGridView.Rows[row].Cells["ui_FDFormatIndicator"].ReadOnly = false;
      }
      else
      {
        // The value is cleared before the cell is locked, so a flag that no longer applies is
        // never kept set. The same holds for RTR and BRS below. A cleared flag is not written
        // again: Mono raises CellValueChanged also for an equal value.
        if (!false.Equals(ui_senddataGridView.Rows[row].Cells["ui_FDFormatIndicator"].Value))
          ui_senddataGridView.Rows[row].Cells["ui_FDFormatIndicator"].Value = false;
        ui_senddataGridView.Rows[row].Cells["ui_FDFormatIndicator"].ReadOnly = true;
      }
    }

    /// <summary>
    /// Locks or unlocks the RTR checkbox of one row; locking clears it first.
    /// </summary>
    private void SetRTREnabled(int row, bool enabled)
    {
      if (enabled)
      {
        ui_senddataGridView.Rows[row].Cells["ui_remoteFrame"].ReadOnly = false;
      }
      else
      {
        if (!false.Equals(ui_senddataGridView.Rows[row].Cells["ui_remoteFrame"].Value))
          ui_senddataGridView.Rows[row].Cells["ui_remoteFrame"].Value = false;
        ui_senddataGridView.Rows[row].Cells["ui_remoteFrame"].ReadOnly = true;
      }
    }

    /// <summary>
    /// Locks or unlocks the BRS checkbox of one row; locking clears it first.
    /// </summary>
    private void SetBRSEnabled(int row, bool enabled)
    {
      if (enabled)
      {
        ui_senddataGridView.Rows[row].Cells["ui_BitRateSwitch"].ReadOnly = false;
      }
      else
      {
        if (!false.Equals(ui_senddataGridView.Rows[row].Cells["ui_BitRateSwitch"].Value))
          ui_senddataGridView.Rows[row].Cells["ui_BitRateSwitch"].Value = false;
        ui_senddataGridView.Rows[row].Cells["ui_BitRateSwitch"].ReadOnly = true;
      }
    }

    /// <summary>
    /// Sets the FDF, BRS and RTR locks of every row except the new row from its channel's FD flag
    /// and its own FDF value.
    /// </summary>
    private void CheckFDFandRTR()
    {
      for (int rowCount = ui_senddataGridView.Rows.Count - 1, i = 0; i < rowCount; i++)
      {
        // A channel number beyond the flag array falls back to channel 0; for example channel 5
        // with three flags uses flag 0.
        Int32 tx_ch = Convert.ToInt32(ui_senddataGridView.Rows[i].Cells["ui_SoftwareChannelColmun"].Value);

        // Prevent DB+SW channel not set to connect application
        if (_setFDF.Length <= tx_ch)
          tx_ch = 0;

        if (_setFDF[tx_ch] == false) // CAN-FD not enabled
        {
          SetFDFEnabled(i, false);
          SetBRSEnabled(i, false);
          SetRTREnabled(i, true);
        }
        else // CAN-FD enabled
        {
          SetFDFEnabled(i, true);

          if ((Boolean)(ui_senddataGridView.Rows[i].Cells["ui_FDFormatIndicator"].Value) == true)
          {
            SetRTREnabled(i, false);
            SetBRSEnabled(i, true);
          }
          else if ((Boolean)(ui_senddataGridView.Rows[i].Cells["ui_FDFormatIndicator"].Value) == false)
          {
            SetRTREnabled(i, true);
            SetBRSEnabled(i, false);
          }
        }
      }
    }

    /// <summary>
    /// Locks the data bytes of every row except the new row according to its DLC, as the DLC branch
    /// of CellValueChanged does for one row.
    /// </summary>
    private void TextBoxGreyOut()
    {
      // Rating "textBox" data bytes with respect to DLC;
      // Loop Each data grid
      for (int rowCount = ui_senddataGridView.Rows.Count - 1, i = 0; i < rowCount; i++)
      {
        int dlcValue = Convert.ToInt32(ui_senddataGridView.Rows[i].Cells["ui_dlcColumn"].Value);
        Int32 firsttextBox = ui_senddataGridView.Rows[i].Cells["ui_dlcColumn"].ColumnIndex + 1;;
        if (dlcValue > 8)
          dlcValue = 8;

        for (Int32 j = 0; j < 8; j++)
        {
          if (j < dlcValue)
          {
            ui_senddataGridView[firsttextBox + j, i].ReadOnly = false;
          }
          else
          {
            ui_senddataGridView[firsttextBox + j, i].ReadOnly = true;
          }

        }
        ui_senddataGridView.InvalidateRow(i);
      }
    }

    /// <summary>
    /// Read-only is the only on/off state of a Send button: CellContentClick ignores read-only
    /// cells and ButtonPaint draws them greyed.
    /// </summary>
    private void toggleSendButtonState(int row, bool buttonState)
    {
        // Enable send button of row
        ui_senddataGridView.Rows[row].Cells["ui_sendButtonColumn"].ReadOnly = !buttonState;
    }

    /// <summary>
    /// Enables a row's Send button only for a parsed, non-zero channel that is in range and active
    /// while on the bus. For example, channel "2" with the device at index 2 active and on bus
    /// enables it, and the new row's empty channel fails the parse and stays locked.
    /// </summary>
    private void setSendButtonStates()
    {
      foreach (DataGridViewRow row in ui_senddataGridView.Rows)
      {

        int channelValue;
        bool success = int.TryParse(row.Cells["ui_SoftwareChannelColmun"].Value?.ToString(), out channelValue);

        if (!success)
        {
          toggleSendButtonState(row.Index, false);
          continue;
        }

        // The null and length checks come before the index, so a channel beyond the device array
        // disables the button without indexing.
        bool buttonState = _isActiveDevices != null && 
                           channelValue < _isActiveDevices.Length &&
                           _isOnBus && 
                           _isActiveDevices[channelValue] &&
                           channelValue != 0;

        toggleSendButtonState(row.Index, buttonState);
      }
    }


    /// <summary>
    /// After rows are rebuilt while on the bus, rows whose button still reads "Stop" get back the
    /// locked channel cell and the colored button that CellContentClick set.
    /// </summary>
    private void disableSoftwareChannelDropDownMenu()
    {
      /********************
      *  When user starts sending a message, it is intended to be send from there only, 
      * no need to sacrifice space from drop down menu only to show the channel which is denied disabled
      * ********************/
      if (_isOnBus)
      {
        foreach (DataGridViewRow row in ui_senddataGridView.Rows)
        {
          if (Convert.ToString(row.Cells["ui_sendButtonColumn"].Value) == "Stop")
          {
            row.Cells["ui_SoftwareChannelColmun"].ReadOnly = true;
            row.Cells["ui_SoftwareChannelColmun"].Style.BackColor = SystemColors.ButtonFace;
            row.Cells["ui_SoftwareChannelColmun"].Style.SelectionBackColor = SystemColors.ButtonFace;
            row.Cells["ui_SoftwareChannelColmun"].Style.SelectionForeColor = SystemColors.WindowText;

            row.Cells["ui_sendButtonColumn"].Style.BackColor = ColorTranslator.FromHtml("#80B361"); // green color
          }
        }
      }
    }
    /// <summary>
    /// Paints a read-only cell as a disabled 16×16 checkbox centered in the cell, then its border,
    /// and returns true so the grid skips its own painting. An editable cell returns false.
    /// </summary>
    private bool CheckBoxPaint(Int32 columnIndex, Int32 rowIndex, DataGridViewCellPaintingEventArgs e)
    {
      // Drawing Custom Checkbox
      Rectangle buttonPos = ui_senddataGridView.GetCellDisplayRectangle(columnIndex, rowIndex, false);

      DataGridViewCell cell = ui_senddataGridView[columnIndex, rowIndex];

      if (cell.ReadOnly)
      {
        // center button
        buttonPos.X += (buttonPos.Width - 16) / 2;
        buttonPos.Y += (buttonPos.Height - 16) / 2;
        buttonPos.Width = 16; // default checkbox width
        buttonPos.Height = 16; // default checkbox height

        if (VisualStyleRenderer.IsSupported)
        {
          // With visual styles, only the background is drawn for cells that are not checkboxes,
          // such as the data bytes, so their values are not shown while they are locked.
          e.CellStyle.BackColor = ColorTranslator.FromHtml("#F2F2F2");
          e.Paint(Rectangle.Round(e.Graphics.ClipBounds), DataGridViewPaintParts.Background);
          if (cell.GetType() == typeof(DataGridViewCheckBoxCell))
              new VisualStyleRenderer(VisualStyleElement.Button.CheckBox.UncheckedDisabled).DrawBackground(e.Graphics, buttonPos);


        }
        else
        {
          ControlPaint.DrawCheckBox(e.Graphics, buttonPos,
                ButtonState.Inactive);
        }


        // Skip rest
        e.Paint(Rectangle.Round(e.Graphics.ClipBounds), DataGridViewPaintParts.Border);
        return true;
      }
      return false;
    }

    /// <summary>
    /// Draws a read-only Send cell as an inactive button labelled "Send" in grey, whatever the
    /// cell's value, and returns true to skip default painting.
    /// </summary>
    private bool ButtonPaint(Int32 columnIndex, Int32 rowIndex, DataGridViewCellPaintingEventArgs e)
    {
      // Drawing Custom Checkbox
      Rectangle buttonPos = ui_senddataGridView.GetCellDisplayRectangle(columnIndex, rowIndex, false);

      DataGridViewCell cell = ui_senddataGridView[columnIndex, rowIndex];

      if (cell.ReadOnly)
      {
        if (cell.GetType() == typeof(DataGridViewButtonCell))
        {
          ControlPaint.DrawButton(e.Graphics, buttonPos, ButtonState.Inactive);

          Font font = new Font("Segoe UI", 8);
          TextFormatFlags flags = TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter;
          TextRenderer.DrawText(e.Graphics, "Send", font,
                                              buttonPos,
                                              SystemColors.GrayText,
                                              flags);
        }
        // Skip rest
        e.Paint(Rectangle.Round(e.Graphics.ClipBounds), DataGridViewPaintParts.Border);
        return true;
      }
      return false;
    }

    /// <summary>
    /// Channel (0), RTR (4), FDF (5), BRS (6) and DLC (9) commit as soon as they turn dirty. Their
    /// CellValueChanged logic then runs on the click or choice rather than when the cell is left.
    /// </summary>
    private void ui_senddataGridView_CurrentCellDirtyStateChanged(object sender, EventArgs e)
    {
      if (ui_senddataGridView.CurrentCell.ColumnIndex == 0 ||
        ui_senddataGridView.CurrentCell.ColumnIndex == 4 ||
        ui_senddataGridView.CurrentCell.ColumnIndex == 5 ||
        ui_senddataGridView.CurrentCell.ColumnIndex == 6 ||
        ui_senddataGridView.CurrentCell.ColumnIndex == 9)
      {
        if (ui_senddataGridView.IsCurrentCellDirty)
        {
            ui_senddataGridView.CommitEdit(DataGridViewDataErrorContexts.Commit);
        }
      }
    }

    /// <summary>
    /// Runs the usual refresh when the grid gets its binding context, so the locks and colors also
    /// apply to rows bound at startup.
    /// </summary>
    private void ui_senddataGridView_BindingContextChanged(object sender, EventArgs e)
    {
      MultiplexorIndicator(ui_senddataGridView.RowCount); // "Hard coloring" in databinding phase                // Coloring data bytes
      CheckFDFandRTR();
      TextBoxGreyOut();
      setSendButtonStates();
    }

    private void ui_senddataGridView_CellEnter(object sender, DataGridViewCellEventArgs e)
    {
      // Mono's grid adds a bound row twice when its new row is entered and loses one again, with an
      // exception, when it is left. So entering the new row adds the row here, unbound, as
      // AddMessage does, and moves on into it.
      if (e.RowIndex != ui_senddataGridView.NewRowIndex || ui_senddataGridView.Rows[e.RowIndex].DataBoundItem != null)
        return;
      ui_senddataGridView.DataSource = null;
      _sendCanMessageList.Add(new SendCanMessageDataGridItem(new J1939ProtocolEngine()));
      ui_senddataGridView.DataSource = _sendCanMessageList;
      CheckFDFandRTR();
      TextBoxGreyOut();
      setSendButtonStates();
      // The entered cell is made current again, now on a bound row.
      ui_senddataGridView.CurrentCell = ui_senddataGridView[e.ColumnIndex, e.RowIndex];
    }

    private void ui_senddataGridView_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
    {
      // Mono leaves the drop-down of a combo cell with a data source on the list's first item,
      // which leaving the cell then writes. It is set to the cell's value once the grid is done:
      // while the grid binds, the last row reads as the new row, with no value.
      ComboBox comboBox = e.Control as ComboBox;
      if (comboBox != null)
        BeginInvoke(new MethodInvoker(delegate
        {
          // The deferred call checks for a current cell because the grid may have none by the time
          // it runs.
          if (ui_senddataGridView.CurrentCell != null)
            comboBox.SelectedItem = ui_senddataGridView.CurrentCell.Value;
        }));
    }

    private void ui_senddataGridView_UserAddedRow(object sender, DataGridViewRowEventArgs e)
    {
      // The Send cell of the row passed with the event starts locked; setSendButtonStates decides
      // later whether it opens.
      ui_senddataGridView.Rows[e.Row.Index].Cells["ui_sendButtonColumn"].ReadOnly = true;
    }

    /// <summary>
    /// Toolbar entry points that run the same handlers as the menu items.
    /// </summary>
    public void ToolBarAddMessage()
    {
      AddMessage(this, EventArgs.Empty);
    }

    public void ToolBarRemoveMessage()
    {
      RemoveMessage(this, EventArgs.Empty);
    }

    public void ToolBarRemoveAll()
    {
      RemoveAll(this, EventArgs.Empty);
    }

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      // Disposes the container the designer created for the binding sources.
      if (disposing)
      {
        if (components != null)
        {
          components.Dispose();
        }
      }
      base.Dispose(disposing);
    }

    #region Component Designer generated code
    /// <summary>
    /// Required method for Designer support - do not modify 
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
      this.splitContainer1 = new System.Windows.Forms.SplitContainer();
      this.ui_senddataGridView = new System.Windows.Forms.DataGridView();
      this.ui_SoftwareChannelColmun = new System.Windows.Forms.DataGridViewComboBoxColumn();
      this.ui_MessageNameColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.ui_IdentifierColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.ui_ExtendedIdentifierColumn = new System.Windows.Forms.DataGridViewCheckBoxColumn();
      this.ui_remoteFrame = new System.Windows.Forms.DataGridViewCheckBoxColumn();
      this.ui_FDFormatIndicator = new System.Windows.Forms.DataGridViewCheckBoxColumn();
      this.ui_BitRateSwitch = new System.Windows.Forms.DataGridViewCheckBoxColumn();
      this.ui_CycleTimeColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.ui_burstColmun = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.ui_dlcColumn = new System.Windows.Forms.DataGridViewComboBoxColumn();
      this.ui_data00Column = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.ui_data01Column = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.ui_data02Column = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.ui_data3Column = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.ui_data4Column = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.ui_data05Column = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.ui_data06Column = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.ui_data07Column = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.ui_sendButtonColumn = new System.Windows.Forms.DataGridViewButtonColumn();
      this.ui_CommentsColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.ui_dgSignalsGridView = new System.Windows.Forms.DataGridView();
      this.ui_SignalNameColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.ui_RawValueColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.ui_physValueColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.ui_unitColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.ui_commentColmun = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.softwareChannelsListBindingSource = new System.Windows.Forms.BindingSource(this.components);
      this.dlcListBindingSource = new System.Windows.Forms.BindingSource(this.components);
      ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
      this.splitContainer1.Panel1.SuspendLayout();
      this.splitContainer1.Panel2.SuspendLayout();
      this.splitContainer1.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.ui_senddataGridView)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.ui_dgSignalsGridView)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.softwareChannelsListBindingSource)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.dlcListBindingSource)).BeginInit();
      this.SuspendLayout();
      // 
      // splitContainer1
      // 
      this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
      this.splitContainer1.Location = new System.Drawing.Point(0, 0);
      this.splitContainer1.Name = "splitContainer1";
      this.splitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal;
      // 
      // splitContainer1.Panel1
      // 
      this.splitContainer1.Panel1.Controls.Add(this.ui_senddataGridView);
      this.splitContainer1.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No;
      // 
      // splitContainer1.Panel2
      // 
      this.splitContainer1.Panel2.Controls.Add(this.ui_dgSignalsGridView);
      this.splitContainer1.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No;
      this.splitContainer1.RightToLeft = System.Windows.Forms.RightToLeft.No;
      this.splitContainer1.Size = new System.Drawing.Size(978, 448);
      this.splitContainer1.SplitterDistance = 286;
      this.splitContainer1.TabIndex = 0;
      // 
      // ui_senddataGridView
      // 
      this.ui_senddataGridView.AccessibleName = "Table";
      this.ui_senddataGridView.AllowUserToResizeRows = false;
      this.ui_senddataGridView.BackgroundColor = System.Drawing.SystemColors.Window;
      this.ui_senddataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
      this.ui_senddataGridView.CellBorderStyle = global::GUILib.Properties.Settings.Default.gridViewCellBorderStyle;
      this.ui_senddataGridView.ColumnHeadersBorderStyle = global::GUILib.Properties.Settings.Default.gridViewHeaderBorderStyle;
      this.ui_senddataGridView.ColumnHeadersHeight = global::GUILib.Properties.Settings.Default.gridViewHeaderHeight;
      this.ui_senddataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
      this.ui_senddataGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ui_SoftwareChannelColmun,
            this.ui_MessageNameColumn,
            this.ui_IdentifierColumn,
            this.ui_ExtendedIdentifierColumn,
            this.ui_remoteFrame,
            this.ui_FDFormatIndicator,
            this.ui_BitRateSwitch,
            this.ui_CycleTimeColumn,
            this.ui_burstColmun,
            this.ui_dlcColumn,
            this.ui_data00Column,
            this.ui_data01Column,
            this.ui_data02Column,
            this.ui_data3Column,
            this.ui_data4Column,
            this.ui_data05Column,
            this.ui_data06Column,
            this.ui_data07Column,
            this.ui_sendButtonColumn,
            this.ui_CommentsColumn});
      this.ui_senddataGridView.DataBindings.Add(new System.Windows.Forms.Binding("ColumnHeadersBorderStyle", global::GUILib.Properties.Settings.Default, "gridViewHeaderBorderStyle", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
      this.ui_senddataGridView.DataBindings.Add(new System.Windows.Forms.Binding("ColumnHeadersHeight", global::GUILib.Properties.Settings.Default, "gridViewHeaderHeight", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
      this.ui_senddataGridView.DataBindings.Add(new System.Windows.Forms.Binding("CellBorderStyle", global::GUILib.Properties.Settings.Default, "gridViewCellBorderStyle", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
      this.ui_senddataGridView.Dock = System.Windows.Forms.DockStyle.Fill;
      this.ui_senddataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
      this.ui_senddataGridView.Location = new System.Drawing.Point(0, 0);
      this.ui_senddataGridView.Margin = new System.Windows.Forms.Padding(4);
      this.ui_senddataGridView.MultiSelect = false;
      this.ui_senddataGridView.Name = "ui_senddataGridView";
      this.ui_senddataGridView.RowHeadersWidth = 30;
      this.ui_senddataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
      this.ui_senddataGridView.Size = new System.Drawing.Size(978, 286);
      this.ui_senddataGridView.TabIndex = 1;
      this.ui_senddataGridView.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.ui_senddataGridView_CellContentClick);
      this.ui_senddataGridView.CellEnter += new System.Windows.Forms.DataGridViewCellEventHandler(this.ui_senddataGridView_CellEnter);
      this.ui_senddataGridView.CellMouseDoubleClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.ui_senddataGridView_CellMouseDoubleClick);
      this.ui_senddataGridView.CellPainting += new System.Windows.Forms.DataGridViewCellPaintingEventHandler(this.ui_senddataGridView_CellPainting);
      this.ui_senddataGridView.CellParsing += new System.Windows.Forms.DataGridViewCellParsingEventHandler(this.ui_senddataGridView_CellParsing);
      this.ui_senddataGridView.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.ui_senddataGridView_CellValueChanged);
      this.ui_senddataGridView.CurrentCellDirtyStateChanged += new System.EventHandler(this.ui_senddataGridView_CurrentCellDirtyStateChanged);
      this.ui_senddataGridView.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this.ui_senddataGridView_DataError);
      this.ui_senddataGridView.EditingControlShowing += new System.Windows.Forms.DataGridViewEditingControlShowingEventHandler(this.ui_senddataGridView_EditingControlShowing);
      this.ui_senddataGridView.SelectionChanged += new System.EventHandler(this.ui_senddataGridView_SelectionChanged);
      this.ui_senddataGridView.UserAddedRow += new System.Windows.Forms.DataGridViewRowEventHandler(this.ui_senddataGridView_UserAddedRow);
      this.ui_senddataGridView.UserDeletingRow += new System.Windows.Forms.DataGridViewRowCancelEventHandler(this.ui_senddataGridView_UserDeletingRow);
      this.ui_senddataGridView.BindingContextChanged += new System.EventHandler(this.ui_senddataGridView_BindingContextChanged);
      // 
      // ui_SoftwareChannelColmun
      // 
      this.ui_SoftwareChannelColmun.DataPropertyName = "SoftwareChannelString";
      this.ui_SoftwareChannelColmun.DataSource = this.softwareChannelsListBindingSource;
      this.ui_SoftwareChannelColmun.HeaderText = "Ch";
      this.ui_SoftwareChannelColmun.Name = "ui_SoftwareChannelColmun";
      this.ui_SoftwareChannelColmun.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_SoftwareChannelColmun.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
      this.ui_SoftwareChannelColmun.Width = 40;
      // 
      // ui_MessageNameColumn
      // 
      this.ui_MessageNameColumn.DataPropertyName = "MessageName";
      this.ui_MessageNameColumn.HeaderText = "Message Name";
      this.ui_MessageNameColumn.MinimumWidth = 60;
      this.ui_MessageNameColumn.Name = "ui_MessageNameColumn";
      this.ui_MessageNameColumn.ReadOnly = true;
      this.ui_MessageNameColumn.ToolTipText = "Double click for adding messages from db";
      this.ui_MessageNameColumn.Width = 140;
      // 
      // ui_IdentifierColumn
      // 
      this.ui_IdentifierColumn.DataPropertyName = "CanId_29bit";
      this.ui_IdentifierColumn.HeaderText = "Identifier";
      this.ui_IdentifierColumn.MaxInputLength = 10;
      this.ui_IdentifierColumn.Name = "ui_IdentifierColumn";
      this.ui_IdentifierColumn.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_IdentifierColumn.Width = 65;
      // 
      // ui_ExtendedIdentifierColumn
      // 
      this.ui_ExtendedIdentifierColumn.DataPropertyName = "isExtended";
      this.ui_ExtendedIdentifierColumn.HeaderText = "Ext ID";
      this.ui_ExtendedIdentifierColumn.MinimumWidth = 42;
      this.ui_ExtendedIdentifierColumn.Name = "ui_ExtendedIdentifierColumn";
      this.ui_ExtendedIdentifierColumn.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_ExtendedIdentifierColumn.Width = 42;
      // 
      // ui_remoteFrame
      // 
      this.ui_remoteFrame.DataPropertyName = "isRemoteFrame";
      this.ui_remoteFrame.HeaderText = "RTR";
      this.ui_remoteFrame.MinimumWidth = 40;
      this.ui_remoteFrame.Name = "ui_remoteFrame";
      this.ui_remoteFrame.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_remoteFrame.Width = 40;
      // 
      // ui_FDFormatIndicator
      // 
      this.ui_FDFormatIndicator.DataPropertyName = "isFDFormatIndicator";
      this.ui_FDFormatIndicator.HeaderText = "FDF";
      this.ui_FDFormatIndicator.MinimumWidth = 33;
      this.ui_FDFormatIndicator.Name = "ui_FDFormatIndicator";
      this.ui_FDFormatIndicator.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_FDFormatIndicator.Width = 33;
      // 
      // ui_BitRateSwitch
      // 
      this.ui_BitRateSwitch.DataPropertyName = "isBitRateSwitch";
      this.ui_BitRateSwitch.HeaderText = "BRS";
      this.ui_BitRateSwitch.MinimumWidth = 35;
      this.ui_BitRateSwitch.Name = "ui_BitRateSwitch";
      this.ui_BitRateSwitch.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_BitRateSwitch.Width = 35;
      // 
      // ui_CycleTimeColumn
      // 
      this.ui_CycleTimeColumn.DataPropertyName = "Intervall";
      this.ui_CycleTimeColumn.HeaderText = "Cycle (ms)";
      this.ui_CycleTimeColumn.Name = "ui_CycleTimeColumn";
      this.ui_CycleTimeColumn.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_CycleTimeColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
      this.ui_CycleTimeColumn.ToolTipText = "0 = disabled";
      this.ui_CycleTimeColumn.Width = 70;
      // 
      // ui_burstColmun
      // 
      this.ui_burstColmun.DataPropertyName = "Burst";
      this.ui_burstColmun.HeaderText = "Burst";
      this.ui_burstColmun.Name = "ui_burstColmun";
      this.ui_burstColmun.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_burstColmun.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
      this.ui_burstColmun.Width = 40;
      // 
      // ui_dlcColumn
      // 
      this.ui_dlcColumn.DataPropertyName = "Dlc";
      this.ui_dlcColumn.DataSource = this.dlcListBindingSource;
      this.ui_dlcColumn.HeaderText = "DLC";
      this.ui_dlcColumn.MaxDropDownItems = 9;
      this.ui_dlcColumn.MinimumWidth = 41;
      this.ui_dlcColumn.Name = "ui_dlcColumn";
      this.ui_dlcColumn.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_dlcColumn.Width = 41;
      // 
      // ui_data00Column
      // 
      this.ui_data00Column.DataPropertyName = "Data0";
      this.ui_data00Column.HeaderText = "0";
      this.ui_data00Column.MinimumWidth = 33;
      this.ui_data00Column.Name = "ui_data00Column";
      this.ui_data00Column.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_data00Column.Width = 33;
      // 
      // ui_data01Column
      // 
      this.ui_data01Column.DataPropertyName = "Data1";
      this.ui_data01Column.HeaderText = "1";
      this.ui_data01Column.MinimumWidth = 33;
      this.ui_data01Column.Name = "ui_data01Column";
      this.ui_data01Column.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_data01Column.Width = 33;
      // 
      // ui_data02Column
      // 
      this.ui_data02Column.DataPropertyName = "Data2";
      this.ui_data02Column.HeaderText = "2";
      this.ui_data02Column.MinimumWidth = 33;
      this.ui_data02Column.Name = "ui_data02Column";
      this.ui_data02Column.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_data02Column.Width = 33;
      // 
      // ui_data3Column
      // 
      this.ui_data3Column.DataPropertyName = "Data3";
      this.ui_data3Column.HeaderText = "3";
      this.ui_data3Column.MinimumWidth = 33;
      this.ui_data3Column.Name = "ui_data3Column";
      this.ui_data3Column.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_data3Column.Width = 33;
      // 
      // ui_data4Column
      // 
      this.ui_data4Column.DataPropertyName = "Data4";
      this.ui_data4Column.HeaderText = "4";
      this.ui_data4Column.MinimumWidth = 33;
      this.ui_data4Column.Name = "ui_data4Column";
      this.ui_data4Column.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_data4Column.Width = 33;
      // 
      // ui_data05Column
      // 
      this.ui_data05Column.DataPropertyName = "Data5";
      this.ui_data05Column.HeaderText = "5";
      this.ui_data05Column.MinimumWidth = 33;
      this.ui_data05Column.Name = "ui_data05Column";
      this.ui_data05Column.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_data05Column.Width = 33;
      // 
      // ui_data06Column
      // 
      this.ui_data06Column.DataPropertyName = "Data6";
      this.ui_data06Column.HeaderText = "6";
      this.ui_data06Column.MinimumWidth = 33;
      this.ui_data06Column.Name = "ui_data06Column";
      this.ui_data06Column.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_data06Column.Width = 33;
      // 
      // ui_data07Column
      // 
      this.ui_data07Column.DataPropertyName = "Data7";
      this.ui_data07Column.HeaderText = "7";
      this.ui_data07Column.MinimumWidth = 33;
      this.ui_data07Column.Name = "ui_data07Column";
      this.ui_data07Column.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_data07Column.Width = 33;
      // 
      // ui_sendButtonColumn
      // 
      this.ui_sendButtonColumn.DataPropertyName = "ButtonText";
      dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
      dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.ButtonFace;
      this.ui_sendButtonColumn.DefaultCellStyle = dataGridViewCellStyle2;
      this.ui_sendButtonColumn.HeaderText = "Send";
      this.ui_sendButtonColumn.Name = "ui_sendButtonColumn";
      this.ui_sendButtonColumn.ReadOnly = true;
      this.ui_sendButtonColumn.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_sendButtonColumn.Text = "Send";
      this.ui_sendButtonColumn.Width = 50;
      // 
      // ui_CommentsColumn
      // 
      this.ui_CommentsColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
      this.ui_CommentsColumn.DataPropertyName = "Comments";
      this.ui_CommentsColumn.HeaderText = "Comments";
      this.ui_CommentsColumn.MinimumWidth = 200;
      this.ui_CommentsColumn.Name = "ui_CommentsColumn";
      this.ui_CommentsColumn.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      // 
      // ui_dgSignalsGridView
      // 
      this.ui_dgSignalsGridView.AllowUserToAddRows = false;
      this.ui_dgSignalsGridView.AllowUserToResizeRows = false;
      this.ui_dgSignalsGridView.BackgroundColor = System.Drawing.SystemColors.Window;
      this.ui_dgSignalsGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
      this.ui_dgSignalsGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
      this.ui_dgSignalsGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ui_SignalNameColumn,
            this.ui_RawValueColumn,
            this.ui_physValueColumn,
            this.ui_unitColumn,
            this.ui_commentColmun});
      this.ui_dgSignalsGridView.Dock = System.Windows.Forms.DockStyle.Fill;
      this.ui_dgSignalsGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
      this.ui_dgSignalsGridView.Location = new System.Drawing.Point(0, 0);
      this.ui_dgSignalsGridView.Margin = new System.Windows.Forms.Padding(4);
      this.ui_dgSignalsGridView.MultiSelect = false;
      this.ui_dgSignalsGridView.Name = "ui_dgSignalsGridView";
      this.ui_dgSignalsGridView.RowHeadersWidth = 30;
      this.ui_dgSignalsGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
      this.ui_dgSignalsGridView.Size = new System.Drawing.Size(978, 158);
      this.ui_dgSignalsGridView.TabIndex = 4;
      this.ui_dgSignalsGridView.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.ui_dgSignalsGridView_CellFormatting);
      this.ui_dgSignalsGridView.CellParsing += new System.Windows.Forms.DataGridViewCellParsingEventHandler(this.ui_dgSignalsGridView_CellParsing);
      this.ui_dgSignalsGridView.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.ui_dgSignalsGridView_CellValueChanged);
      this.ui_dgSignalsGridView.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this.ui_dgSignalsGridView_DataError);
      // 
      // ui_SignalNameColumn
      // 
      this.ui_SignalNameColumn.DataPropertyName = "SignalName";
      this.ui_SignalNameColumn.HeaderText = "Signal Name";
      this.ui_SignalNameColumn.MinimumWidth = 85;
      this.ui_SignalNameColumn.Name = "ui_SignalNameColumn";
      this.ui_SignalNameColumn.ReadOnly = true;
      this.ui_SignalNameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
      this.ui_SignalNameColumn.Width = 200;
      // 
      // ui_RawValueColumn
      // 
      this.ui_RawValueColumn.DataPropertyName = "RawValue";
      this.ui_RawValueColumn.HeaderText = "Raw Value";
      this.ui_RawValueColumn.Name = "ui_RawValueColumn";
      this.ui_RawValueColumn.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_RawValueColumn.Width = 135;
      // 
      // ui_physValueColumn
      // 
      this.ui_physValueColumn.DataPropertyName = "PhysValueString";
      this.ui_physValueColumn.HeaderText = "Phys Value";
      this.ui_physValueColumn.Name = "ui_physValueColumn";
      this.ui_physValueColumn.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_physValueColumn.Width = 140;
      // 
      // ui_unitColumn
      // 
      this.ui_unitColumn.DataPropertyName = "Unit";
      this.ui_unitColumn.HeaderText = "Unit";
      this.ui_unitColumn.Name = "ui_unitColumn";
      this.ui_unitColumn.ReadOnly = true;
      this.ui_unitColumn.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      this.ui_unitColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
      this.ui_unitColumn.Width = 110;
      // 
      // ui_commentColmun
      // 
      this.ui_commentColmun.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
      this.ui_commentColmun.DataPropertyName = "Comment";
      this.ui_commentColmun.HeaderText = "Comment";
      this.ui_commentColmun.MinimumWidth = 200;
      this.ui_commentColmun.Name = "ui_commentColmun";
      this.ui_commentColmun.ReadOnly = true;
      this.ui_commentColmun.Resizable = System.Windows.Forms.DataGridViewTriState.False;
      // 
      // softwareChannelsListBindingSource
      // 
      this.softwareChannelsListBindingSource.DataSource = new CanCommon.SoftwareChannelsList();
      // 
      // dlcListBindingSource
      // 
      this.dlcListBindingSource.DataSource = new CanCommon.DlcList();
      // 
      // SendGridView
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.BackColor = System.Drawing.SystemColors.Window;
      this.Controls.Add(this.splitContainer1);
      this.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.Name = "SendGridView";
      this.Size = new System.Drawing.Size(978, 448);
      this.splitContainer1.Panel1.ResumeLayout(false);
      this.splitContainer1.Panel2.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
      this.splitContainer1.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.ui_senddataGridView)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.ui_dgSignalsGridView)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.softwareChannelsListBindingSource)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.dlcListBindingSource)).EndInit();
      this.ResumeLayout(false);

    }
    #endregion

    /// <summary>
    /// Channel names shown in the channel combo column; SetAvailableChannels refills it.
    /// </summary>
    private System.Windows.Forms.BindingSource softwareChannelsListBindingSource;
    private System.Windows.Forms.SplitContainer splitContainer1;
    private System.Windows.Forms.DataGridView ui_senddataGridView;
    private System.Windows.Forms.DataGridView ui_dgSignalsGridView;
    /// <summary>
    /// Source of the DLC combo column, bound to _dlcList by DlcInitialize.
    /// </summary>
    private System.Windows.Forms.BindingSource dlcListBindingSource;
    private System.Windows.Forms.DataGridViewTextBoxColumn ui_SignalNameColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn ui_RawValueColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn ui_physValueColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn ui_unitColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn ui_commentColmun;
    private DataGridViewComboBoxColumn ui_SoftwareChannelColmun;
        private DataGridViewTextBoxColumn ui_MessageNameColumn;
        private DataGridViewTextBoxColumn ui_IdentifierColumn;
        private DataGridViewCheckBoxColumn ui_remoteFrame;
        private DataGridViewCheckBoxColumn ui_ExtendedIdentifierColumn;
        private DataGridViewCheckBoxColumn ui_FDFormatIndicator;
        private DataGridViewCheckBoxColumn ui_BitRateSwitch;
        private DataGridViewTextBoxColumn ui_CycleTimeColumn;
        private DataGridViewTextBoxColumn ui_burstColmun;
        private DataGridViewComboBoxColumn ui_dlcColumn;
        private DataGridViewTextBoxColumn ui_data00Column;
        private DataGridViewTextBoxColumn ui_data01Column;
        private DataGridViewTextBoxColumn ui_data02Column;
        private DataGridViewTextBoxColumn ui_data3Column;
        private DataGridViewTextBoxColumn ui_data4Column;
        private DataGridViewTextBoxColumn ui_data05Column;
        private DataGridViewTextBoxColumn ui_data06Column;
        private DataGridViewTextBoxColumn ui_data07Column;
        private DataGridViewButtonColumn ui_sendButtonColumn;
        private DataGridViewTextBoxColumn ui_CommentsColumn;
        /// <summary>
        /// True while SelectionChanged has switched edit-on-enter off for a row selection; the next
        /// selection change without a selected row switches it back.
        /// </summary>
        private bool _dataGridViewEditsuspended = false;
    }
}
