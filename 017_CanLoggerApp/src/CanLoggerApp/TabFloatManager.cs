using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace CanLoggerApp
{
    /// <summary>
    /// A tab page's own window: its page name, where the window was, whether it was maximized and
    /// whether the page floats.
    /// </summary>
    public class FloatingLayoutEntry
    {
        public FloatingLayoutEntry(string pageName, Rectangle bounds, bool maximized, bool floating)
        {
            PageName = pageName;
            Bounds = bounds;
            Maximized = maximized;
            Floating = floating;
        }

        public string PageName { get; private set; }
        public Rectangle Bounds { get; private set; }
        public bool Maximized { get; private set; }
        public bool Floating { get; private set; }
    }

    /// <summary>
    /// The window a floating tab page lives in, inside a tab control of its own. Shortcut keys go
    /// first to CommandKeyHandler, so the main menu's shortcuts work here too.
    /// </summary>
    public class FloatingTabForm : Form
    {
        private readonly TabControl _host;

        public FloatingTabForm(TabPage page)
        {
            Page = page;
            _host = new TabControl { Dock = DockStyle.Fill };
            _host.TabPages.Add(page);
            // Mono hides a page as it is added to a tab control and shows it only when selected anew.
            page.Show();
            Controls.Add(_host);
            Text = page.Text.Trim();
            KeyPreview = true;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.Manual;
        }

        public TabPage Page { get; private set; }

        public Func<Keys, bool> CommandKeyHandler { get; set; }

        /// <summary>
        /// Takes the page out of the window, so the window can be closed without it.
        /// </summary>
        public void ReleasePage()
        {
            _host.TabPages.Remove(Page);
        }

        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            if (CommandKeyHandler != null && CommandKeyHandler(keyData))
            {
                return true;
            }
            return base.ProcessCmdKey(ref msg, keyData);
        }
    }

    /// <summary>
    /// Moves tab pages out of the tab grid into windows of their own and back. Each page docks
    /// back into the grid section it came from. The window of each page that has floated is
    /// remembered by page name until ResetLayout, and GetLayout/ApplyLayout save and restore it.
    /// </summary>
    public class TabFloatManager
    {
        private readonly TabGrid _grid;
        private readonly List<TabPage> _pageOrder;
        private readonly Form _owner;
        private readonly Dictionary<TabPage, FloatingTabForm> _floating = new Dictionary<TabPage, FloatingTabForm>();
        private readonly Dictionary<TabPage, int> _dockSections = new Dictionary<TabPage, int>();
        private readonly Dictionary<string, FloatingLayoutEntry> _layout = new Dictionary<string, FloatingLayoutEntry>();

        public event EventHandler FloatingStateChanged;
        public event KeyEventHandler FloatingKeyDown;

        public TabFloatManager(TabGrid grid, List<TabPage> pageOrder, Form owner)
        {
            _grid = grid;
            _pageOrder = pageOrder;
            _owner = owner;
        }

        public Func<Keys, bool> CommandKeyHandler { get; set; }

        public bool HasFloatingPages
        {
            get { return _floating.Count > 0; }
        }

        /// <summary>
        /// The pages shown, docked or floating, in page-list order.
        /// </summary>
        public IList<TabPage> ActivePages()
        {
            return _pageOrder.Where(p => _floating.ContainsKey(p) || _grid.SectionIndexOf(p) >= 0).ToList();
        }

        public bool IsFloating(TabPage page)
        {
            return page != null && _floating.ContainsKey(page);
        }

        /// <summary>
        /// The grid section a floating page docks back into.
        /// </summary>
        public int GetDockSection(TabPage page)
        {
            int section;
            return _dockSections.TryGetValue(page, out section) ? section : 0;
        }

        public IEnumerable<FloatingLayoutEntry> GetLayout()
        {
            foreach (FloatingTabForm form in _floating.Values)
            {
                Remember(form, true);
            }
            return _pageOrder.Where(p => _layout.ContainsKey(p.Name)).Select(p => _layout[p.Name]).ToList();
        }

        public void ApplyLayout(IEnumerable<FloatingLayoutEntry> entries)
        {
            _layout.Clear();
            foreach (FloatingLayoutEntry entry in entries)
            {
                TabPage page = _pageOrder.FirstOrDefault(p => p.Name == entry.PageName);
                if (page == null)
                {
                    continue;
                }
                _layout[page.Name] = entry;
                if (entry.Floating)
                {
                    Float(page);
                }
            }
        }

        public void Float(TabPage page)
        {
            int section = _grid.SectionIndexOf(page);
            if (section < 0)
            {
                return;
            }
            _dockSections[page] = section;
            _grid.RemoveTab(page);

            FloatingTabForm form = new FloatingTabForm(page);
            form.CommandKeyHandler = CommandKeyHandler;
            FloatingLayoutEntry entry;
            if (_layout.TryGetValue(page.Name, out entry) && !entry.Bounds.IsEmpty)
            {
                form.Bounds = entry.Bounds;
            }
            else
            {
                form.Bounds = new Rectangle(_owner.Left + 40 * (_floating.Count + 1), _owner.Top + 40 * (_floating.Count + 1),
                    Math.Max(400, _grid.Width), Math.Max(300, _grid.Height));
            }
            form.FormClosing += FloatingForm_FormClosing;
            form.KeyDown += FloatingForm_KeyDown;
            _floating[page] = form;
            form.Show(_owner);
            if (entry != null && entry.Maximized)
            {
                form.WindowState = FormWindowState.Maximized;
            }
            Remember(form, true);
            OnFloatingStateChanged();
        }

        public void FloatAll()
        {
            foreach (TabPage page in _grid.DockedPages)
            {
                Float(page);
            }
        }

        public void Dock(TabPage page)
        {
            FloatingTabForm form;
            if (page == null || !_floating.TryGetValue(page, out form))
            {
                return;
            }
            Remember(form, false);
            _floating.Remove(page);
            form.FormClosing -= FloatingForm_FormClosing;
            form.KeyDown -= FloatingForm_KeyDown;
            form.ReleasePage();
            form.Close();
            form.Dispose();
            _grid.InsertTab(page, GetDockSection(page), true);
            OnFloatingStateChanged();
        }

        public void DockAll()
        {
            foreach (TabPage page in _floating.Keys.ToList())
            {
                Dock(page);
            }
        }

        /// <summary>
        /// Docks every page and forgets every window position.
        /// </summary>
        public void ResetLayout()
        {
            DockAll();
            _layout.Clear();
            _dockSections.Clear();
        }

        /// <summary>
        /// Gives a floating page back to the grid, so the caller can remove or move it there.
        /// </summary>
        public void Release(TabPage page)
        {
            Dock(page);
        }

        private void Remember(FloatingTabForm form, bool floating)
        {
            bool maximized = form.WindowState == FormWindowState.Maximized;
            Rectangle bounds = form.WindowState == FormWindowState.Normal ? form.Bounds : form.RestoreBounds;
            _layout[form.Page.Name] = new FloatingLayoutEntry(form.Page.Name, bounds, maximized, floating);
        }

        private void FloatingForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Closing the window by hand docks its page; when the main window closes, the page
            // goes with it.
            if (e.CloseReason == CloseReason.UserClosing)
            {
                e.Cancel = true;
                Dock(((FloatingTabForm)sender).Page);
            }
        }

        private void FloatingForm_KeyDown(object sender, KeyEventArgs e)
        {
            if (FloatingKeyDown != null)
            {
                FloatingKeyDown(sender, e);
            }
        }

        private void OnFloatingStateChanged()
        {
            if (FloatingStateChanged != null)
            {
                FloatingStateChanged(this, EventArgs.Empty);
            }
        }
    }
}
