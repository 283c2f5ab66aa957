using System;
using System.Windows.Forms;

namespace CanLoggerApp
{
    /// <summary>
    /// Menu and toolbar jobs of the main window that are not joined yet: licence import, the
    /// licence-expired callback, About, Report Bug, the database editor and the database logging
    /// settings. Each handler here does nothing and grants nothing.
    /// </summary>
    public partial class CanPc : Form
    {
        /// <summary>
        /// The record button the licence gate enables; not on any toolbar yet.
        /// </summary>
        private ToolStripButton ui_ToolStripRecord = new ToolStripButton();

        private void LicenseExpired()
        {
        }

        private void ImportLicense(object sender, EventArgs e)
        {
        }

        private void AboutMenu_Click(object sender, EventArgs e)
        {
        }

        private void ui_miReportBug_Click(object sender, EventArgs e)
        {
        }

        private void DatabaseEditor_Click(object sender, EventArgs e)
        {
        }

        private void ui_miDbcLogSettings_Click(object sender, EventArgs e)
        {
        }
    }
}
