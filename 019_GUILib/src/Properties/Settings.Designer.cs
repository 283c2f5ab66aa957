namespace GUILib.Properties
{
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.10.0.0")]
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default
        {
            get
            {
                return defaultInstance;
            }
        }

        /// <summary>
        /// Look of the send grid's cells and column headers.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Single")]
        public global::System.Windows.Forms.DataGridViewCellBorderStyle gridViewCellBorderStyle
        {
            get
            {
                return ((global::System.Windows.Forms.DataGridViewCellBorderStyle)(this["gridViewCellBorderStyle"]));
            }
            set
            {
                this["gridViewCellBorderStyle"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Raised")]
        public global::System.Windows.Forms.DataGridViewHeaderBorderStyle gridViewHeaderBorderStyle
        {
            get
            {
                return ((global::System.Windows.Forms.DataGridViewHeaderBorderStyle)(this["gridViewHeaderBorderStyle"]));
            }
            set
            {
                this["gridViewHeaderBorderStyle"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("23")]
        public int gridViewHeaderHeight
        {
            get
            {
                return ((int)(this["gridViewHeaderHeight"]));
            }
            set
            {
                this["gridViewHeaderHeight"] = value;
            }
        }
    }
}
