// Stand-in for the DevExpress tree list (XtraTreeList) that 009_WindowsApplication1 shows its
// device parameters in: a flat list of nodes drawn by a read-only WinForms DataGridView, with the
// in-place editors of Editors.cs placed over the focused cell. Only the members the program
// calls are here.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraTreeList.Nodes;

namespace DevExpress.XtraTreeList.Data
{
    public enum UnboundColumnType { Bound, Integer, Decimal, DateTime, String, Boolean, Object }
}

namespace DevExpress.XtraTreeList.Columns
{
    public class TreeListOptionsColumn
    {
        public bool AllowEdit { get; set; } = true;
        public bool AllowFocus { get; set; } = true;
        public bool AllowMove { get; set; } = true;
        public bool AllowMoveToCustomizationForm { get; set; } = true;
        public bool AllowSize { get; set; } = true;
        public bool AllowSort { get; set; } = true;
        public bool FixedWidth { get; set; }
        public bool ReadOnly { get; set; }
    }

    public class TreeListColumn
    {
        public string Caption { get; set; } = "";
        public string FieldName { get; set; } = "";
        public string Name { get; set; } = "";
        public bool Visible { get; set; }
        public int VisibleIndex { get; set; } = -1;
        public int Width { get; set; } = 75;
        public RepositoryItem ColumnEdit { get; set; }
        public Data.UnboundColumnType UnboundType { get; set; }
        public AppearanceObject AppearanceCell { get; } = new AppearanceObject();
        public TreeListOptionsColumn OptionsColumn { get; } = new TreeListOptionsColumn();

        /// <summary>Position in the tree list's columns, which is the index node values use.</summary>
        public int AbsoluteIndex { get; internal set; } = -1;
    }

    public class TreeListColumnCollection : IEnumerable<TreeListColumn>
    {
        private readonly List<TreeListColumn> list = new List<TreeListColumn>();
        private readonly TreeList owner;

        internal TreeListColumnCollection(TreeList owner) { this.owner = owner; }

        public int Count => list.Count;
        public TreeListColumn this[int index] => list[index];

        public void AddRange(TreeListColumn[] columns)
        {
            foreach (TreeListColumn c in columns)
            {
                c.AbsoluteIndex = list.Count;
                list.Add(c);
            }
            owner.LayoutColumns();
        }

        public IEnumerator<TreeListColumn> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => list.GetEnumerator();
    }
}

namespace DevExpress.XtraTreeList.Nodes
{
    public class TreeListNode
    {
        private readonly object[] values;
        internal TreeList Owner;

        internal TreeListNode(TreeList owner, object[] values)
        {
            Owner = owner;
            this.values = values;
        }

        public int Id => Owner == null ? -1 : Owner.Nodes.IndexOf(this);

        public object GetValue(int columnIndex) => columnIndex < values.Length ? values[columnIndex] : null;
        public object GetValue(TreeListColumn column) => GetValue(column.AbsoluteIndex);

        public void SetValue(int columnIndex, object value)
        {
            values[columnIndex] = value;
            Owner?.ShowNodeValue(this, columnIndex);
        }

        public void SetValue(TreeListColumn column, object value) => SetValue(column.AbsoluteIndex, value);
    }

    public class TreeListNodes : IEnumerable<TreeListNode>
    {
        private readonly List<TreeListNode> list = new List<TreeListNode>();

        public int Count => list.Count;
        public TreeListNode this[int index] => list[index];
        public TreeListNode FirstNode => list.Count > 0 ? list[0] : null;

        internal int IndexOf(TreeListNode node) => list.IndexOf(node);
        internal void Add(TreeListNode node) => list.Add(node);
        internal void Clear() => list.Clear();

        public IEnumerator<TreeListNode> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => list.GetEnumerator();
    }
}

namespace DevExpress.XtraTreeList
{
    public class CellValueChangedEventArgs : EventArgs
    {
        public CellValueChangedEventArgs(TreeListNode node, TreeListColumn column, object value)
        {
            Node = node;
            Column = column;
            Value = value;
        }

        public TreeListNode Node { get; }
        public TreeListColumn Column { get; }
        public object Value { get; }
    }

    public class GetCustomNodeCellEditEventArgs : EventArgs
    {
        public GetCustomNodeCellEditEventArgs(TreeListNode node, TreeListColumn column, RepositoryItem item)
        {
            Node = node;
            Column = column;
            RepositoryItem = item;
        }

        public TreeListNode Node { get; }
        public TreeListColumn Column { get; }
        public RepositoryItem RepositoryItem { get; set; }
    }

    public class FocusedNodeChangedEventArgs : EventArgs
    {
        public FocusedNodeChangedEventArgs(TreeListNode oldNode, TreeListNode node)
        {
            OldNode = oldNode;
            Node = node;
        }

        public TreeListNode OldNode { get; }
        public TreeListNode Node { get; }
    }

    public delegate void CellValueChangedEventHandler(object sender, CellValueChangedEventArgs e);
    public delegate void GetCustomNodeCellEditEventHandler(object sender, GetCustomNodeCellEditEventArgs e);
    public delegate void FocusedNodeChangedEventHandler(object sender, FocusedNodeChangedEventArgs e);

    public class TreeListAppearanceCollection
    {
        public AppearanceObject Empty { get; } = new AppearanceObject();
        public AppearanceObject HeaderPanel { get; } = new AppearanceObject();
        public AppearanceObject Row { get; } = new AppearanceObject();
    }

    public class TreeListOptionsView
    {
        public bool AutoWidth { get; set; } = true;
        public bool ShowIndentAsRowStyle { get; set; }
        public bool ShowIndicator { get; set; } = true;
        public bool ShowRoot { get; set; } = true;
    }

    public class RepositoryItemCollection : List<RepositoryItem>
    {
    }

    /// <summary>
    /// A list of rows, one per node, with one value per column. The focused cell of an editable
    /// column gets an editor; leaving the cell writes the editor's value to the node and raises
    /// CellValueChanged when it differs. Values set in code raise no events.
    /// </summary>
    public class TreeList : Control, ISupportInitialize
    {
        private readonly Grid grid;
        private readonly RepositoryItemTextEdit defaultItem = new RepositoryItemTextEdit();
        private TreeListNode focusedNode, editorNode;
        private TreeListColumn focusedColumn, editorColumn;
        private BaseEdit activeEditor;
        private bool syncing;

        public TreeList()
        {
            Columns = new TreeListColumnCollection(this);
            grid = new Grid(this)
            {
                Dock = DockStyle.Fill,
                ReadOnly = true,
                AllowUserToAddRows = false,
                AllowUserToDeleteRows = false,
                AllowUserToResizeRows = false,
                MultiSelect = false,
                SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize,
            };
            grid.CellClick += (s, e) => { if (e.RowIndex >= 0) FocusCell(e.RowIndex, e.ColumnIndex); };
            grid.CurrentCellChanged += (s, e) => { if (!syncing && grid.CurrentCell != null) FocusCell(grid.CurrentCell.RowIndex, -1); };
            grid.KeyDown += (s, e) => OnKeyDown(e);
            grid.Scroll += (s, e) => CloseEditor();
            Controls.Add(grid);
        }

        public TreeListColumnCollection Columns { get; }
        public TreeListNodes Nodes { get; } = new TreeListNodes();
        public RepositoryItemCollection RepositoryItems { get; } = new RepositoryItemCollection();
        public TreeListAppearanceCollection Appearance { get; } = new TreeListAppearanceCollection();
        public TreeListOptionsView OptionsView { get; } = new TreeListOptionsView();
        public int RowHeight { get; set; } = -1;
        public BaseEdit ActiveEditor => activeEditor;

        public event CellValueChangedEventHandler CellValueChanged;
        public event GetCustomNodeCellEditEventHandler CustomNodeCellEditForEditing;
        public event FocusedNodeChangedEventHandler FocusedNodeChanged;
        public event CancelEventHandler ShowingEditor;
        public event EventHandler ShownEditor;

        public TreeListNode FocusedNode
        {
            get { return focusedNode; }
            set
            {
                CloseEditor();
                TreeListNode old = focusedNode;
                focusedNode = value != null && value.Owner == this ? value : null;
                SelectRow();
                if (old != focusedNode) FocusedNodeChanged?.Invoke(this, new FocusedNodeChangedEventArgs(old, focusedNode));
            }
        }

        public TreeListColumn FocusedColumn
        {
            get { return focusedColumn; }
            set
            {
                if (value == focusedColumn) return;
                CloseEditor();
                focusedColumn = value;
            }
        }

        public void BeginInit() { }

        public void EndInit() => LayoutColumns();

        public void BeginUnboundLoad() => grid.SuspendLayout();

        public void EndUnboundLoad() => grid.ResumeLayout();

        /// <summary>
        /// The parent node is ignored, so every node becomes a row in one flat list; DevExpress
        /// nests the new node under parentNode. nodeData must also be an object array here, so a
        /// null nodeData throws, whereas DevExpress accepts null and creates a node with empty
        /// cells.
        /// </summary>
        public TreeListNode AppendNode(object nodeData, TreeListNode parentNode)
        {
            var values = new object[Math.Max(Columns.Count, ((object[])nodeData).Length)];
            ((object[])nodeData).CopyTo(values, 0);
            var node = new TreeListNode(this, values);
            Nodes.Add(node);
            var cells = new object[Columns.Count];
            for (int i = 0; i < cells.Length; i++) cells[i] = values[i];
            syncing = true;
            try { grid.Rows.Add(cells); }
            finally { syncing = false; }
            return node;
        }

        public void ClearNodes()
        {
            CloseEditor();
            foreach (TreeListNode n in Nodes) n.Owner = null;
            Nodes.Clear();
            syncing = true;
            grid.Rows.Clear();
            syncing = false;
            TreeListNode old = focusedNode;
            focusedNode = null;
            if (old != null) FocusedNodeChanged?.Invoke(this, new FocusedNodeChangedEventArgs(old, null));
        }

        /// <summary>Moves the focus to the next node, after writing the open editor's value.</summary>
        public void MoveNext() => MoveBy(1);

        private void MoveBy(int step)
        {
            CloseEditor();
            if (focusedNode == null) return;
            int i = Nodes.IndexOf(focusedNode) + step;
            if (i >= 0 && i < Nodes.Count) FocusedNode = Nodes[i];
        }

        /// <summary>Opens the editor on the focused cell unless its column or the handlers refuse it.</summary>
        public void ShowEditor()
        {
            if (activeEditor != null || focusedNode == null || focusedColumn == null) return;
            if (!focusedColumn.OptionsColumn.AllowEdit || focusedColumn.OptionsColumn.ReadOnly) return;
            var showing = new CancelEventArgs();
            ShowingEditor?.Invoke(this, showing);
            if (showing.Cancel) return;
            var custom = new GetCustomNodeCellEditEventArgs(focusedNode, focusedColumn, focusedColumn.ColumnEdit ?? defaultItem);
            CustomNodeCellEditForEditing?.Invoke(this, custom);

            int row = Nodes.IndexOf(focusedNode);
            grid.FirstDisplayedScrollingRowIndex = Math.Max(0, Math.Min(row, grid.FirstDisplayedScrollingRowIndex));
            Rectangle cell = grid.GetCellDisplayRectangle(focusedColumn.AbsoluteIndex, row, false);
            if (cell.Height == 0)
            {
                grid.FirstDisplayedScrollingRowIndex = row;
                cell = grid.GetCellDisplayRectangle(focusedColumn.AbsoluteIndex, row, false);
            }
            BaseEdit editor = (custom.RepositoryItem ?? defaultItem).GetEditor();
            editorNode = focusedNode;
            editorColumn = focusedColumn;
            editor.EditValue = focusedNode.GetValue(focusedColumn);
            editor.Bounds = new Rectangle(cell.X + grid.Left, cell.Y + grid.Top, cell.Width, cell.Height);
            if (!Controls.Contains(editor)) Controls.Add(editor);
            editor.Visible = true;
            editor.BringToFront();
            editor.Focus();
            activeEditor = editor;
            ShownEditor?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>Hides the editor and writes its value to its cell, raising CellValueChanged on a change.</summary>
        private void CloseEditor(bool keepValue = true)
        {
            BaseEdit editor = activeEditor;
            if (editor == null) return;
            activeEditor = null;
            object value = editor.EditValue;
            editor.Visible = false;
            grid.Focus();
            if (keepValue && editorNode.Owner == this && Convert.ToString(value) != Convert.ToString(editorNode.GetValue(editorColumn)))
            {
                editorNode.SetValue(editorColumn, value);
                CellValueChanged?.Invoke(this, new CellValueChangedEventArgs(editorNode, editorColumn, value));
            }
        }

        /// <summary>
        /// Enter is not handled here, so it neither writes nor closes the editor. In DevExpress,
        /// Enter posts the value and closes the editor. Only Escape, and in a text editor Up and
        /// Down, act here.
        /// </summary>
        internal void EditorKey(KeyEventArgs e)
        {
            if (e.Handled || activeEditor == null) return;
            if (e.KeyCode == Keys.Escape) CloseEditor(false);
            else if (activeEditor is TextEdit && e.KeyCode == Keys.Down) MoveBy(1);
            else if (activeEditor is TextEdit && e.KeyCode == Keys.Up) MoveBy(-1);
        }

        internal void ShowNodeValue(TreeListNode node, int columnIndex)
        {
            int row = Nodes.IndexOf(node);
            if (row >= 0 && columnIndex < grid.ColumnCount) grid.Rows[row].Cells[columnIndex].Value = node.GetValue(columnIndex);
        }

        internal void LayoutColumns()
        {
            grid.Columns.Clear();
            grid.RowHeadersVisible = OptionsView.ShowIndicator;
            grid.AutoSizeColumnsMode = OptionsView.AutoWidth ? DataGridViewAutoSizeColumnsMode.Fill : DataGridViewAutoSizeColumnsMode.None;
            if (RowHeight > 0) grid.RowTemplate.Height = RowHeight;
            // Only the background of the empty area and the header and row fonts are applied here.
            // The row and header colours are ignored, although DevExpress draws with them.
            if (Appearance.Empty.Options.UseBackColor) grid.BackgroundColor = Appearance.Empty.BackColor;
            if (Appearance.HeaderPanel.Options.UseFont) grid.ColumnHeadersDefaultCellStyle.Font = Appearance.HeaderPanel.Font;
            if (Appearance.Row.Options.UseFont) grid.DefaultCellStyle.Font = Appearance.Row.Font;
            foreach (TreeListColumn c in Columns)
            {
                // Columns are never sortable or movable here, whatever AllowSort and AllowMove
                // say. In DevExpress, those options let the user sort by clicking a header and
                // drag columns to new places.
                var gc = new DataGridViewTextBoxColumn
                {
                    HeaderText = c.Caption,
                    Name = c.Name,
                    Visible = c.Visible,
                    SortMode = DataGridViewColumnSortMode.NotSortable,
                    Resizable = c.OptionsColumn.AllowSize ? DataGridViewTriState.True : DataGridViewTriState.False,
                };
                // Only centring is applied here; Near and Far leave the grid's default alignment.
                // DevExpress also aligns text to the left or right edge.
                if (c.AppearanceCell.Options.UseTextOptions && c.AppearanceCell.TextOptions.HAlignment == HorzAlignment.Center)
                    gc.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                grid.Columns.Add(gc);
                gc.Width = c.Width;
            }
            foreach (TreeListColumn c in Columns)
                if (c.VisibleIndex >= 0 && c.VisibleIndex < grid.ColumnCount) grid.Columns[c.AbsoluteIndex].DisplayIndex = c.VisibleIndex;
            if (focusedColumn == null)
                foreach (TreeListColumn c in Columns)
                    if (c.OptionsColumn.AllowFocus) { focusedColumn = c; break; }
        }

        private void FocusCell(int row, int column)
        {
            if (syncing || row < 0 || row >= Nodes.Count) return;
            if (column >= 0 && Columns[column].OptionsColumn.AllowFocus) FocusedColumn = Columns[column];
            if (Nodes[row] != focusedNode) FocusedNode = Nodes[row];
            else if (column >= 0) ShowEditor();
        }

        private void SelectRow()
        {
            int row = focusedNode == null ? -1 : Nodes.IndexOf(focusedNode);
            syncing = true;
            try
            {
                foreach (DataGridViewColumn c in grid.Columns)
                    if (row >= 0 && c.Visible) { grid.CurrentCell = grid.Rows[row].Cells[c.Index]; break; }
            }
            finally { syncing = false; }
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            // Controls the program places on the list, such as its busy picture, go in front of the rows.
            if (e.Control != grid) e.Control.BringToFront();
        }

        internal void RaiseKeyDown(KeyEventArgs e) => OnKeyDown(e);

        /// <summary>The row display. Enter is the tree list's, not a move to the next grid row.</summary>
        private class Grid : DataGridView
        {
            private readonly TreeList owner;

            internal Grid(TreeList owner) { this.owner = owner; }

            protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
            {
                if (keyData == Keys.Enter)
                {
                    owner.RaiseKeyDown(new KeyEventArgs(keyData));
                    return true;
                }
                return base.ProcessCmdKey(ref msg, keyData);
            }
        }
    }
}
