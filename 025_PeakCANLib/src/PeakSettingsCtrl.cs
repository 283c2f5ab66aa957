/*
 * Empty settings panel for PEAK devices; it only runs the designer layout.
 */
using System.Windows.Forms;

namespace PeakCANLib
{
    public partial class PeakSettingsCtrl : UserControl
    {
        public PeakSettingsCtrl()
        {
            InitializeComponent();
        }
    }
}
