/*
 * Builds one list view row from a DBCSignal and keeps that signal in SignalReference.
 */
namespace CanCommon
{
    using System.Collections.Generic;
    using System.Windows.Forms;

    public class ExtendedLVItem : ListViewItem
    {
        public DBCSignal SignalReference { get; set; }

        public ExtendedLVItem(DBCSignal signal)
        {
            this.Text = signal.SignalName;
            this.SubItems.AddRange(new string[4] { signal.MessageName, signal.DatabaseName, signal.SourceNode, "" });
            // Without this, the blank cell at SubItems[4] would follow the row style and lose the
            // signal color.
            this.UseItemStyleForSubItems = false;
            this.SubItems[4].BackColor = signal.SignalColor;

            SignalReference = signal;
        }
    }
}
