using System.Configuration;
using System.Drawing;
using System.Windows.Forms;

namespace CanLoggerApp.Properties
{
    /// <summary>
    /// The user's settings the main window keeps between runs: the selected tab and where the
    /// window was.
    /// </summary>
    internal sealed class Settings : ApplicationSettingsBase
    {
        private static readonly Settings defaultInstance = (Settings)Synchronized(new Settings());

        public static Settings Default
        {
            get { return defaultInstance; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("0")]
        public int cantrace_tab_view_selected_index
        {
            get { return (int)this["cantrace_tab_view_selected_index"]; }
            set { this["cantrace_tab_view_selected_index"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("0, 0")]
        public Point WindowLocation
        {
            get { return (Point)this["WindowLocation"]; }
            set { this["WindowLocation"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("CenterScreen")]
        public FormStartPosition cantrace_app_set_defLocation
        {
            get { return (FormStartPosition)this["cantrace_app_set_defLocation"]; }
            set { this["cantrace_app_set_defLocation"] = value; }
        }
    }
}
