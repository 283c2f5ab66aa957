using System.Reflection;
using System.Windows.Forms;

namespace GraphControl
{
    public static class ControlExtensions
    {
        /// <summary>
        /// Sets a control's protected DoubleBuffered property, e.g. to stop a grid flickering
        /// while its cells update.
        /// </summary>
        public static void DoubleBuffered(this Control control, bool enabled)
        {
            typeof(Control).GetProperty("DoubleBuffered", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(control, enabled, null);
        }
    }
}
