// Stand-in for the DevExpress in-place editors (XtraEditors) that 009_WindowsApplication1's tree
// list uses: a text editor and a drop-down editor, described by repository items, built on the
// standard WinForms TextBox and ComboBox. Only the members the program calls are here.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.Utils
{
    public enum HorzAlignment { Default, Near, Center, Far }

    public class AppearanceOptions
    {
        public bool UseFont { get; set; }
        public bool UseBackColor { get; set; }
        public bool UseForeColor { get; set; }
        public bool UseTextOptions { get; set; }
    }

    public class TextOptions
    {
        public HorzAlignment HAlignment { get; set; }
    }

    /// <summary>Font, colours and text alignment of one part of a control.</summary>
    public class AppearanceObject
    {
        public Font Font { get; set; }
        public Color BackColor { get; set; }
        public Color ForeColor { get; set; }
        public AppearanceOptions Options { get; } = new AppearanceOptions();
        public TextOptions TextOptions { get; } = new TextOptions();
    }
}

namespace DevExpress.XtraEditors
{
    using DevExpress.XtraEditors.Repository;

    public enum PopupCloseMode { Normal, Cancel, Immediate, CloseUpKey }

    /// <summary>
    /// An editor the tree list places over a cell. The visible part is an inner WinForms control,
    /// whose keys are raised as this control's KeyDown.
    /// </summary>
    public abstract class BaseEdit : Control
    {
        internal RepositoryItem Item;

        protected BaseEdit(Control inner)
        {
            Inner = inner;
            Inner.Dock = DockStyle.Fill;
            Inner.KeyDown += (s, e) =>
            {
                OnKeyDown(e);
                (Parent as DevExpress.XtraTreeList.TreeList)?.EditorKey(e);
            };
            Controls.Add(Inner);
        }

        protected Control Inner { get; }

        /// <summary>
        /// EditValue always comes back here as the inner control's text, a string, whatever type
        /// was assigned; in DevExpress, EditValue keeps the object that was set.
        /// </summary>
        public virtual object EditValue
        {
            get { return Inner.Text; }
            set { Inner.Text = value == null ? "" : value.ToString(); }
        }

        // The base constructor reads and sets Text before Inner exists.
        public override string Text
        {
            get { return Inner == null ? base.Text : Convert.ToString(EditValue); }
            set { if (Inner == null) base.Text = value; else EditValue = value; }
        }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            Inner.Focus();
        }

        internal virtual void Prepare(RepositoryItem item)
        {
            Item = item;
            if (item.Appearance.Options.UseFont && item.Appearance.Font != null) Inner.Font = item.Appearance.Font;
        }
    }

    public class TextEdit : BaseEdit
    {
        public TextEdit() : base(new TextBox { BorderStyle = BorderStyle.None }) { }

        internal override void Prepare(RepositoryItem item)
        {
            base.Prepare(item);
            ((TextBox)Inner).SelectAll();
        }
    }

    public class ComboBoxEdit : BaseEdit
    {
        private string text = "";
        private bool loading, picked;

        public ComboBoxEdit() : base(new WheelComboBox { DropDownStyle = ComboBoxStyle.DropDown })
        {
            var combo = (WheelComboBox)Inner;
            combo.Owner = this;
            combo.TextChanged += (s, e) => { if (!loading && !combo.DroppedDown) text = combo.Text; };
            combo.SelectionChangeCommitted += (s, e) => picked = true;
            combo.SelectedIndexChanged += (s, e) => OnSelectedIndexChanged();
            combo.DropDown += (s, e) => picked = false;
            combo.DropDownClosed += (s, e) => OnClosed();
        }

        // The text is kept here, so a value the handlers set while the list is open is the one
        // that stays, whatever the list shows.
        public override object EditValue
        {
            get { return text; }
            set
            {
                text = value == null ? "" : value.ToString();
                loading = true;
                Inner.Text = text;
                loading = false;
            }
        }

        private RepositoryItemComboBox ComboItem => Item as RepositoryItemComboBox;

        internal override void Prepare(RepositoryItem item)
        {
            base.Prepare(item);
            var combo = (ComboBox)Inner;
            var props = (RepositoryItemComboBox)item;
            loading = true;
            combo.Items.Clear();
            foreach (object o in props.Items) combo.Items.Add(o);
            combo.MaxDropDownItems = Math.Max(1, props.DropDownRows);
            combo.AutoCompleteMode = props.AutoComplete ? AutoCompleteMode.SuggestAppend : AutoCompleteMode.None;
            if (props.AppearanceDropDown.Options.UseFont && props.AppearanceDropDown.Font != null) combo.Font = props.AppearanceDropDown.Font;
            loading = false;
        }

        private void OnSelectedIndexChanged()
        {
            var combo = (ComboBox)Inner;
            if (loading || combo.SelectedIndex < 0) return;
            text = combo.SelectedItem.ToString();
            ComboItem?.RaiseSelectedIndexChanged(this);
            if (!combo.DroppedDown) EditValue = text;
        }

        private void OnClosed()
        {
            if (Inner.Text != text) EditValue = text;
            ComboItem?.RaiseClosed(this, picked ? PopupCloseMode.Normal : PopupCloseMode.Cancel);
        }

        internal bool RaiseMouseWheel(MouseEventArgs e)
        {
            var args = new HandledMouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta);
            ComboItem?.RaiseMouseWheel(this, args);
            return args.Handled;
        }

        private class WheelComboBox : ComboBox
        {
            internal ComboBoxEdit Owner;

            protected override void OnMouseWheel(MouseEventArgs e)
            {
                if (!Owner.RaiseMouseWheel(e)) base.OnMouseWheel(e);
            }
        }
    }
}

namespace DevExpress.XtraEditors.Controls
{
    public enum ButtonPredefines { Glyph, Close, Right, Left, Up, Down, Ellipsis, Combo, OK, Plus, Minus, Delete }

    public class EditorButton
    {
        public EditorButton(ButtonPredefines kind) { Kind = kind; }
        public ButtonPredefines Kind { get; }
    }

    public class EditorButtonCollection : List<EditorButton>
    {
    }

    public class ClosedEventArgs : EventArgs
    {
        public ClosedEventArgs(DevExpress.XtraEditors.PopupCloseMode closeMode) { CloseMode = closeMode; }
        public DevExpress.XtraEditors.PopupCloseMode CloseMode { get; }
    }

    public delegate void ClosedEventHandler(object sender, ClosedEventArgs e);

    public class ComboBoxItemCollection : List<object>
    {
    }
}

namespace DevExpress.XtraEditors.Repository
{
    using DevExpress.Utils;
    using DevExpress.XtraEditors.Controls;

    /// <summary>
    /// Describes an editor kind and its settings; the tree list makes one editor per item and
    /// reuses it each time a cell is edited with that item.
    /// </summary>
    public abstract class RepositoryItem : Component, ISupportInitialize
    {
        private BaseEdit editor;

        public string Name { get; set; }
        /// <summary>
        /// AutoHeight is stored but ignored by this stub: the editor takes the size of the cell it
        /// is placed over. In DevExpress, AutoHeight sizes the editor to its font.
        /// </summary>
        public bool AutoHeight { get; set; } = true;
        public AppearanceObject Appearance { get; } = new AppearanceObject();

        protected abstract BaseEdit CreateEditor();

        internal BaseEdit GetEditor()
        {
            if (editor == null || editor.IsDisposed) editor = CreateEditor();
            editor.Prepare(this);
            return editor;
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    public class RepositoryItemTextEdit : RepositoryItem
    {
        protected override BaseEdit CreateEditor() => new TextEdit();
    }

    public class RepositoryItemComboBox : RepositoryItemTextEdit
    {
        public AppearanceObject AppearanceDropDown { get; } = new AppearanceObject();
        public bool AutoComplete { get; set; } = true;
        public int DropDownRows { get; set; } = 7;
        public ComboBoxItemCollection Items { get; } = new ComboBoxItemCollection();
        /// <summary>
        /// Buttons added here are kept but never drawn or used in this stub. In DevExpress, each
        /// EditorButton shows as a button in the editor.
        /// </summary>
        public EditorButtonCollection Buttons { get; } = new EditorButtonCollection();

        public event ClosedEventHandler Closed;
        public event MouseEventHandler MouseWheel;
        public event EventHandler SelectedIndexChanged;

        protected override BaseEdit CreateEditor() => new ComboBoxEdit();

        internal void RaiseClosed(ComboBoxEdit editor, PopupCloseMode mode) => Closed?.Invoke(editor, new ClosedEventArgs(mode));
        internal void RaiseMouseWheel(ComboBoxEdit editor, HandledMouseEventArgs e) => MouseWheel?.Invoke(editor, e);
        internal void RaiseSelectedIndexChanged(ComboBoxEdit editor) => SelectedIndexChanged?.Invoke(editor, EventArgs.Empty);
    }
}
