namespace CanCommon
{
    using System;
    using System.Reflection;
    using System.Windows.Forms;

    /// <summary>
    /// The main window's menu bar is a MenuStrip, while each view builds its menu as a MenuItem
    /// (GetContextMenu). GetMainMenuItem shows that menu in the bar: opening it runs the view's
    /// Popup handlers, a click runs the view's handler, and checks, enabled state and the
    /// visibility set by SetMenuItemVisible are taken from the view's MenuItems.
    /// </summary>
    public static class MainMenuItem
    {
        public static ToolStripMenuItem GetMainMenuItem(this ICANDataGUIInterface ctrl)
        {
            MenuItem menu = ctrl.GetContextMenu();
            if (menu == null)
            {
                return null;
            }

            ToolStripMenuItem item = Mirror(menu);
            // MenuItem raises no event when Visible changes, so the bar catches up once the
            // messages that changed it are handled.
            Application.Idle += (sender, e) =>
            {
                if (item.Available != menu.Visible)
                {
                    item.Available = menu.Visible;
                }
            };
            return item;
        }

        private static ToolStripMenuItem Mirror(MenuItem menu)
        {
            ToolStripMenuItem item = new ToolStripMenuItem(menu.Text);
            item.Available = menu.Visible;
            item.Enabled = menu.Enabled;
            item.Checked = menu.Checked;
            if (menu.IsParent)
            {
                AddChildren(item, menu);
                item.DropDownOpening += (sender, e) =>
                {
                    // The Popup handlers set the checks; MenuItem raises Popup only from OnPopup.
                    typeof(MenuItem).GetMethod("OnPopup", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(menu, new object[] { EventArgs.Empty });
                    item.DropDownItems.Clear();
                    AddChildren(item, menu);
                };
            }
            else
            {
                item.Click += (sender, e) => menu.PerformClick();
            }
            return item;
        }

        private static void AddChildren(ToolStripMenuItem item, MenuItem menu)
        {
            foreach (MenuItem child in menu.MenuItems)
            {
                if (child.Text == "-")
                {
                    item.DropDownItems.Add(new ToolStripSeparator());
                }
                else
                {
                    item.DropDownItems.Add(Mirror(child));
                }
            }
        }
    }
}
