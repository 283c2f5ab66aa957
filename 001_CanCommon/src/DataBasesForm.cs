using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Windows.Forms;
using log4net;
using System.Reflection;
using Microsoft.Win32;

namespace CanCommon
{
    /// <summary>
    /// Form associate Database file with Software-channels
    /// </summary>
    public partial class DataBasesForm : Form
    {
        private static readonly ILog log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);
        private readonly BindingList<DatabaseGridObj> _dataGridList = new BindingList<DatabaseGridObj>();

        private bool _dataGridViewEditsuspended = false;

        /// <summary>
        /// Constructor to DataBaseForm
        /// </summary>
        /// <param name="availableChannels">available software channels</param>
        /// <param name="DBCList">Database list to show in form</param>
        public DataBasesForm(string[] availableChannels, List<DatabaseGridObj> DBCList)
        {
            log.Debug("Initializing");
            InitializeComponent();

            // Initialize the context menu of the form.
            MyInitializeComponen();

            // Without this line, setting DataSource would add a column for every public property
            // of DatabaseGridObj.
            ui_AssocDatabases.AutoGenerateColumns = false;

            //Software channel list
            // A list instance, not the designer's type, so the names go into a list of strings.
            softwareChannelsListBindingSource.DataSource = new SoftwareChannelsList();
            softwareChannelsListBindingSource.AllowNew = false;
            for (int i = 0; i < availableChannels.Length; i++)
            {
                softwareChannelsListBindingSource.Add(availableChannels[i]);
            }

            if (DBCList != null)
            {
                for (int i = 0; i < DBCList.Count; i++)
                {
                    _dataGridList.Add(DBCList[i]);
                }
            }
            // DataSource is bound only after the channel list is filled, so existing channel
            // values match entries in the combo list.
            ui_AssocDatabases.DataSource = _dataGridList;
            // EditOnEnter may open the first cell's editor while the rows are bound, before it has
            // the row's value; committing that empty text later would reject the row's name. The
            // grid binds again when it is shown and after a removal, each followed by this.
            ui_AssocDatabases.CancelEdit();
        }

        /// <summary>
        /// Gets the databases list
        /// </summary>
        public List<DatabaseGridObj> GetDBCList()
        {
            // Returns a new list, but the items are the same objects shown in the grid.
            return new List<DatabaseGridObj>(_dataGridList);
        }

        private void Okbutton_Click(object sender, EventArgs e)
        {
            log.Debug("Ok button click");
            List<DatabaseGridObj> dbcListCopy = new List<DatabaseGridObj>();
            for (int i = 0; i < _dataGridList.Count; i++)
            {
                dbcListCopy.Add(_dataGridList[i]);
            }
            DataBasesManager.Instance.LoadDatabases(dbcListCopy);
            Close();
        }


        private void btnHelp_Click(object sender, EventArgs e)
        {
            Help.ShowHelp(this, "Documentation\\CanTraceHelp.chm", HelpNavigator.Topic, "Associate_databases.htm");
        }

        /// <summary>
        ///  Handler to the AssocDatabase dataGridView click event 
        /// </summary>
        private void ui_AssocDatabases_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            // Clicks on row headers arrive with column index -1, which makes the Columns lookup
            // throw; the catch at the bottom only logs that case.
            try
            {
                if (ui_AssocDatabases.Columns[e.ColumnIndex].Name == "ui_browse" && e.RowIndex >= 0)
                {
                    // Restores the working directory after browsing so the relative help path
                    // still resolves.
                    openFileDialog.RestoreDirectory = true;
                    if (DialogResult.OK == openFileDialog.ShowDialog(this))
                    {
                        int x = 0;
                        string name = openFileDialog.FileName;
                        // Finds the last backslash or slash (Mono's paths) to strip the folder. Example:
                        // "C:\dbc\engine.dbc" has its last '\' at index 6, so Remove(0, 7) gives
                        // "engine.dbc" and the Replace gives "engine".
                        for (int i = 0; i < openFileDialog.FileName.Length; i++)
                        {
                            if (openFileDialog.FileName[i] == '\\' || openFileDialog.FileName[i] == '/')
                            {
                                x = i;
                            }
                        }
                        name = name.Remove(0, x + 1);
                        // The Replace is case-sensitive and removes ".dbc" wherever it occurs, so
                        // "ENGINE.DBC" keeps its extension.
                        name = name.Replace(".dbc", "");
                        // On the placeholder new row, writing a cell and marking it dirty makes
                        // the grid commit the row to the bound list before the filename is
                        // written.
                        if (e.RowIndex == ui_AssocDatabases.NewRowIndex)
                        {
                            ui_AssocDatabases.Rows[e.RowIndex].Cells["ui_DatabaseName"].Value = name;
                            ui_AssocDatabases.Rows[e.RowIndex].Cells["ui_DatabaseName"].Selected = true;
                            ui_AssocDatabases.NotifyCurrentCellDirty(true);
                        }
                        ui_AssocDatabases.Rows[e.RowIndex].Cells["ui_DatabaseName"].Value = name;
                        ui_AssocDatabases.Rows[e.RowIndex].Cells["ui_DatabaseName"].Selected = true;
                        ui_AssocDatabases.NotifyCurrentCellDirty(true);
                        // Cell lookup by column name ignores case, so this matches the designer
                        // column "ui_databaseFileName".
                        ui_AssocDatabases.Rows[e.RowIndex].Cells["ui_DatabaseFilename"].Value = openFileDialog.FileName;
                    }
                }
                else if (ui_AssocDatabases.Columns[e.ColumnIndex].Name == "ui_editColumn" && e.RowIndex >= 0)
                {
                    try
                    {
                        string path = "";
                        // Only the first value under this key is read, and it is taken as the
                        // editor's install folder. If the key has no values, nothing happens and
                        // no message is shown.
                        RegistryKey key = Registry.LocalMachine.OpenSubKey(@"Software\KVASER AB\DbEdit3", false);
                        if (key != null)
                        {
                            string[] names = key.GetValueNames();
                            foreach (string s in names)
                            {
                                path = key.GetValue(s).ToString();
                                break;
                            }
                            key.Close();

                            if (path.Length != 0)
                            {
                                // The filename is quoted so that a path with spaces reaches the
                                // editor as one argument.
                                Process.Start(new ProcessStartInfo(path + "\\dbedit.exe", "\"" + ui_AssocDatabases.Rows[e.RowIndex].Cells["ui_DatabaseFilename"].Value.ToString() + "\""));
                            }
                        }
                        else
                        {
                            MessageBox.Show("Kvaser Database Editor is not installed", "Not installed", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, 0);
                        }
                    }
                    catch (Exception ex)
                    {
                        MessageBox.Show(ex.ToString(), "Kvaser Database Editor Error", MessageBoxButtons.OK, MessageBoxIcon.Hand,
                                                        MessageBoxDefaultButton.Button1, 0);
                    }
                }



            }
            catch (ArgumentOutOfRangeException ex)
            {
                // Only ArgumentOutOfRangeException is caught here; other exceptions from the
                // browse branch propagate to the caller.
                log.Error("Assoc databases cell content click", ex);
            }

        }

        /// <summary>
        /// EditOnEnter would open a cell editor and take over a full-row selection. The mode is
        /// switched while a row is selected so "Remove Database" can act on that row. The flag
        /// makes sure only a change made here is undone.
        /// </summary>
        private void ui_AssocDatabases_SelectionChanged(object sender, EventArgs e)
        {
            DataGridViewRow cell = ui_AssocDatabases.CurrentRow;
            if (cell != null)
            {
                if (cell.Selected)
                {
                    if (ui_AssocDatabases.EditMode == DataGridViewEditMode.EditOnEnter)
                    {
                        _dataGridViewEditsuspended = true;
                        ui_AssocDatabases.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2;
                        ui_AssocDatabases.EndEdit();
                    }

                }
                else
                {
                    if (_dataGridViewEditsuspended == true)
                    {
                        ui_AssocDatabases.EditMode = DataGridViewEditMode.EditOnEnter;
                        _dataGridViewEditsuspended = false;
                    }
                }
            }
        }

        private void ui_AssocDatabases_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            // A channel value missing from the combo list ends up here. The cell is reset to the
            // first available channel without showing a message.
            if (ui_AssocDatabases.Columns[e.ColumnIndex].Name == "ui_ChannelAssigned")
            {
                ui_AssocDatabases[e.ColumnIndex, e.RowIndex].Value = softwareChannelsListBindingSource.Count > 0 ? softwareChannelsListBindingSource[0] : null;
                return;
            }
            log.Error("Assoc databases " + e.Context);
            MessageBox.Show(e.Exception.Message, "Error in Database Grid Column: " + e.ColumnIndex + " Row: " + e.RowIndex);
        }

        private void MyInitializeComponen()
        {
            MenuItem removeDBfile = new MenuItem("Remove Database", new EventHandler(RemoveDBfile));
            ContextMenu menuItem = new ContextMenu();
            menuItem.MenuItems.Add(removeDBfile);
            ContextMenu = menuItem;
        }

        protected void RemoveDBfile(Object sender, EventArgs e)
        {
            log.Debug("Removes DB-file from list");
            DataGridViewSelectedRowCollection selected = ui_AssocDatabases.SelectedRows;

            // The placeholder new row cannot be removed. Because MultiSelect is off, at most one
            // row is selected.
            if (selected.Count > 0 && !selected[0].IsNewRow)
            {
                // The item leaves the list the dialog returns, while the grid is unbound; binding
                // again rebuilds the rows.
                int index = selected[0].Index;
                ui_AssocDatabases.DataSource = null;
                _dataGridList.RemoveAt(index);
                ui_AssocDatabases.DataSource = _dataGridList;
                ui_AssocDatabases.CancelEdit();
            }
        }

        /// <summary>
        /// A click on the new row first adds an item to the list, so that it lands on that item's
        /// row. Mono's grid entering its new row adds two items and loses its rows when it is left.
        /// </summary>
        private void ui_AssocDatabases_MouseDown(object sender, MouseEventArgs e)
        {
            if (ui_AssocDatabases.HitTest(e.X, e.Y).RowIndex == ui_AssocDatabases.NewRowIndex)
            {
                // Unbound, as Mono's grid moves into its new row when a bound list gets its first item.
                ui_AssocDatabases.DataSource = null;
                _dataGridList.Add(new DatabaseGridObj());
                ui_AssocDatabases.DataSource = _dataGridList;
                // Mono's grid raises no DefaultValuesNeeded, so the row gets its default channel here.
                ui_AssocDatabases_DefaultValuesNeeded(ui_AssocDatabases, new DataGridViewRowEventArgs(ui_AssocDatabases.Rows[_dataGridList.Count - 1]));
            }
        }

        /// <summary>
        /// Mono's channel cell editor shows the shared channel list at its current item, and leaving
        /// the cell writes that item into the row, so the list is put on the row's channel first.
        /// </summary>
        private void ui_AssocDatabases_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            if (ui_AssocDatabases.Columns[e.ColumnIndex].Name == "ui_ChannelAssigned")
            {
                softwareChannelsListBindingSource.Position = softwareChannelsListBindingSource.IndexOf(ui_AssocDatabases[e.ColumnIndex, e.RowIndex].Value);
            }
        }

        private void DataBasesForm_Shown(object sender, EventArgs e)
        {
            ui_AssocDatabases.CancelEdit();
        }

        private void DataBasesForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            log.Debug("Form closing");

            // This reminder runs on every close, whether by OK, Cancel or the window's close box.
            // The key path depends on the assembly title.
            MessageBoxCheck mb = new MessageBoxCheck();
            mb.Show("SOFTWARE\\" + GetAssemblyTitle() + "\\dbcassigninfo", "DontShowAgain",
                                            DialogResult.OK, "Don't inform me this again",
                                            "Please remember assigning db-file"
                                            + " to software channel."
                                            + " If you need to assign one db-file"
                                            + " to several software channels add"
                                            + " one new row for every software channel.",
                                            "Db information", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        private string GetAssemblyTitle()
        {
            AssemblyTitleAttribute title = (AssemblyTitleAttribute)Attribute.GetCustomAttribute(Assembly.GetExecutingAssembly(), typeof(AssemblyTitleAttribute));
            // Throws if the assembly has no AssemblyTitleAttribute.
            return title.Title;
        }

        private void ui_AssocDatabases_DefaultValuesNeeded(object sender, DataGridViewRowEventArgs e)
        {
            // The default channel must be one of the available channels, or DataError fires.
            e.Row.Cells["ui_ChannelAssigned"].Value = "1";
        }

        /// <summary>
        /// Shows Help if F1 is pressed
        /// </summary>
        private void DataBasesForm_KeyDown(object sender, KeyEventArgs e)
        {
            // The form receives F1 before the focused control because KeyPreview is set in the
            // designer.
            if (e.KeyCode == Keys.F1)
            {
                Help.ShowHelp(this, "Documentation\\CanTraceHelp.chm", HelpNavigator.Topic, "Associate_databases.htm");
            }
        }
    }
}
