/*
 * Shows the given signals in a dialog and appends the ones the user picks to the caller's output
 * list. The constructor stores both lists, builds the controls, then fills the view, which needs
 * the list view that InitializeComponent creates. Add and Add all append and close with OK; Close
 * returns Cancel and leaves the output list unchanged.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace CanCommon
{
    public partial class CopySignalsForm : Form
    {
        List<DBCSignal> _signalListIn;
        List<DBCSignal> _selectedSignalsList;
        List<DBCSignal> _signalListOut;
        public CopySignalsForm(List<DBCSignal> SignalListIn, ref List<DBCSignal> SignalListOut)
        {
            _selectedSignalsList = new List<DBCSignal>();
            _signalListIn = SignalListIn;
            // The output list object is shared with the caller, so later additions are visible to
            // them; entries are only appended, never cleared.
            _signalListOut = SignalListOut;
            InitializeComponent();
            UpdateSignalList();
        }

        public void UpdateSignalList()
        {
            CopySignalslistView.Items.Clear();
            if (_signalListIn != null)
            {
                foreach (DBCSignal sig in _signalListIn)
                {
                    CopySignalslistView.Items.Add(new ExtendedLVItem(sig));
                }
                CopySignalslistView.Invalidate();
            }
        }

        /// <summary>
        /// Each selected item is matched to its input signal by reference identity, not value
        /// equality, and only the first match is appended.
        /// </summary>
        void CopySelectedSignalsToReturnSignalList()
        {
            foreach (ExtendedLVItem item in CopySignalslistView.SelectedItems)
            {
                foreach (DBCSignal sig in _signalListIn)
                {
                    if ((object)sig == (object)item.SignalReference)
                    {
                        _signalListOut.Add(sig);
                        break;
                    }
                }
            }
        }
        void ui_btnCopy_Click(object sender, EventArgs e)
        {
            if (CopySignalslistView.SelectedItems.Count > 0)
            {
                CopySelectedSignalsToReturnSignalList();
            }
            // With nothing selected the dialog still returns OK, having appended nothing.
            DialogResult = DialogResult.OK;
            this.Close();
        }
        void ui_btnCopyAll_Click(object sender, EventArgs e)
        {
            _signalListOut.AddRange(_signalListIn);
            DialogResult = DialogResult.OK;
            this.Close();
        }

        void ui_btnCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            this.Close();
        }
    }
}
