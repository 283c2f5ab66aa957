using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace CanLoggerApp
{
    /// <summary>
    /// How the tab grid splits its area. The values are saved in project files as numbers.
    /// </summary>
    public enum TabGridMode
    {
        Single = 0,
        TwoVertical = 1,
        TwoHorizontal = 2,
        Four = 3
    }

    /// <summary>
    /// Hosts the docked tab pages in one, two side by side, two stacked or four sections, each a
    /// tab control. The first section is the form's own tab control; the others come from the
    /// factory. Pages keep the order of the page list in every section. SplitX and SplitY are the
    /// splitter positions in percent of the width and height.
    /// </summary>
    public class TabGrid : Control
    {
        private const int SplitterWidth = 6;
        private const int DefaultSplit = 50;

        private readonly List<TabPage> _pageOrder;
        private readonly Func<TabControl> _createSection;
        private readonly List<TabControl> _allSections = new List<TabControl>();
        private TabGridMode _mode = TabGridMode.Single;
        private TabControl _activeSection;
        private int _splitX = DefaultSplit;
        private int _splitY = DefaultSplit;
        private bool _dragX;
        private bool _dragY;

        public event EventHandler TabsChanged;
        public event EventHandler ActiveSectionChanged;

        public TabGrid(TabControl mainSection, List<TabPage> pageOrder, Func<TabControl> createSection)
        {
            _pageOrder = pageOrder;
            _createSection = createSection;
            if (mainSection.Parent != null)
            {
                mainSection.Parent.Controls.Remove(mainSection);
            }
            mainSection.Dock = DockStyle.None;
            AddSection(mainSection);
            _activeSection = mainSection;
            Controls.Add(mainSection);
        }

        public TabGridMode Mode
        {
            get { return _mode; }
        }

        public int SplitX
        {
            get { return _splitX; }
        }

        public int SplitY
        {
            get { return _splitY; }
        }

        /// <summary>
        /// The sections the current mode shows, the first one first.
        /// </summary>
        public IList<TabControl> Sections
        {
            get { return _allSections.Take(SectionCount(_mode)).ToList(); }
        }

        public TabControl ActiveSection
        {
            get { return _activeSection; }
        }

        public TabPage SelectedTab
        {
            get { return _activeSection.SelectedTab; }
        }

        /// <summary>
        /// The pages in the sections, in page-list order.
        /// </summary>
        public IList<TabPage> DockedPages
        {
            get { return _pageOrder.Where(p => SectionIndexOf(p) >= 0).ToList(); }
        }

        public static int SectionCount(TabGridMode mode)
        {
            switch (mode)
            {
                case TabGridMode.TwoVertical:
                case TabGridMode.TwoHorizontal:
                    return 2;
                case TabGridMode.Four:
                    return 4;
                default:
                    return 1;
            }
        }

        /// <summary>
        /// A mode can be used when every one of its sections gets at least one page.
        /// </summary>
        public bool CanUseMode(TabGridMode mode)
        {
            return DockedPages.Count >= SectionCount(mode);
        }

        public int SectionIndexOf(TabPage page)
        {
            List<TabControl> sections = _allSections.Take(SectionCount(_mode)).ToList();
            for (int i = 0; i < sections.Count; i++)
            {
                if (sections[i].TabPages.Contains(page))
                {
                    return i;
                }
            }
            return -1;
        }

        public void SetMode(TabGridMode mode)
        {
            if (mode == _mode || !CanUseMode(mode))
            {
                return;
            }
            ChangeMode(mode);
            FillEmptySections();
            OnTabsChanged();
        }

        /// <summary>
        /// Restores a saved layout: the mode, the splitter positions and the section of each page
        /// by page name. Pages not named go to the first section; a mode that can't be filled
        /// falls back to the single view.
        /// </summary>
        public void ApplyLayout(TabGridMode mode, int splitX, int splitY, IDictionary<string, int> sections)
        {
            _splitX = ValidSplit(splitX);
            _splitY = ValidSplit(splitY);
            ChangeMode(CanUseMode(mode) ? mode : TabGridMode.Single);
            int count = SectionCount(_mode);
            foreach (TabPage page in DockedPages)
            {
                int section;
                if (sections == null || !sections.TryGetValue(page.Name, out section) || section < 0 || section >= count)
                {
                    section = 0;
                }
                MovePage(page, _allSections[section]);
            }
            FillEmptySections();
            OnTabsChanged();
        }

        public void RemoveTab(TabPage page)
        {
            int section = SectionIndexOf(page);
            if (section < 0)
            {
                return;
            }
            RemovePage(_allSections[section], page);
            if (!CanUseMode(_mode))
            {
                ChangeMode(_mode == TabGridMode.Four && CanUseMode(TabGridMode.TwoVertical) ? TabGridMode.TwoVertical : TabGridMode.Single);
            }
            FillEmptySections();
            OnTabsChanged();
        }

        /// <summary>
        /// Puts a page into the given section (the first one if the mode has no such section), at
        /// its place in the page order, and selects it when select is set.
        /// </summary>
        public void InsertTab(TabPage page, int section, bool select)
        {
            if (SectionIndexOf(page) >= 0)
            {
                return;
            }
            if (section < 0 || section >= SectionCount(_mode))
            {
                section = 0;
            }
            TabControl target = _allSections[section];
            MovePage(page, target);
            if (select)
            {
                target.SelectedTab = page;
                SetActiveSection(target);
            }
            OnTabsChanged();
        }

        private static int ValidSplit(int split)
        {
            return split >= 10 && split <= 90 ? split : DefaultSplit;
        }

        private void AddSection(TabControl section)
        {
            _allSections.Add(section);
            section.Enter += Section_Activated;
            section.MouseDown += Section_Activated;
            section.SelectedIndexChanged += Section_Activated;
        }

        private void Section_Activated(object sender, EventArgs e)
        {
            SetActiveSection((TabControl)sender);
        }

        private void SetActiveSection(TabControl section)
        {
            if (!ReferenceEquals(section, _activeSection) && _allSections.IndexOf(section) < SectionCount(_mode))
            {
                _activeSection = section;
                if (ActiveSectionChanged != null)
                {
                    ActiveSectionChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// Shows the sections of the new mode; the pages of sections it drops go to the first one.
        /// </summary>
        private void ChangeMode(TabGridMode mode)
        {
            int count = SectionCount(mode);
            while (_allSections.Count < count)
            {
                AddSection(_createSection());
            }
            for (int i = count; i < _allSections.Count; i++)
            {
                foreach (TabPage page in _allSections[i].TabPages.Cast<TabPage>().ToList())
                {
                    MovePage(page, _allSections[0]);
                }
                Controls.Remove(_allSections[i]);
            }
            for (int i = 0; i < count; i++)
            {
                if (_allSections[i].Parent != this)
                {
                    Controls.Add(_allSections[i]);
                }
            }
            _mode = mode;
            if (_allSections.IndexOf(_activeSection) >= count)
            {
                _activeSection = _allSections[0];
            }
            PerformLayout();
        }

        /// <summary>
        /// Gives each empty section, from the last, the last page of the fullest one.
        /// </summary>
        private void FillEmptySections()
        {
            List<TabControl> sections = Sections.ToList();
            foreach (TabControl empty in sections.Where(s => s.TabPages.Count == 0).Reverse())
            {
                TabControl fullest = sections.OrderByDescending(s => s.TabPages.Count).First();
                if (fullest.TabPages.Count < 2)
                {
                    break;
                }
                MovePage(fullest.TabPages[fullest.TabPages.Count - 1], empty);
            }
        }

        private void MovePage(TabPage page, TabControl target)
        {
            if (page.Parent == target)
            {
                return;
            }
            TabControl source = page.Parent as TabControl;
            if (source != null)
            {
                RemovePage(source, page);
            }
            int orderIndex = _pageOrder.IndexOf(page);
            int index = target.TabPages.Cast<TabPage>().Count(p => _pageOrder.IndexOf(p) < orderIndex);
            TabPage selected = target.SelectedTab;
            target.TabPages.Insert(index, page);
            // Mono keeps the selected index, not the selected page, when a page is inserted before it.
            if (selected != null)
            {
                target.SelectedTab = selected;
            }
        }

        /// <summary>
        /// Keeps the selection on a page that is still there (Mono leaves it past the last one) and
        /// shows it (Mono leaves the page after a removed selected one hidden).
        /// </summary>
        private static void RemovePage(TabControl section, TabPage page)
        {
            section.TabPages.Remove(page);
            if (section.SelectedIndex >= section.TabPages.Count)
            {
                section.SelectedIndex = section.TabPages.Count - 1;
            }
            if (section.SelectedTab != null)
            {
                section.SelectedTab.Show();
            }
        }

        private void OnTabsChanged()
        {
            if (TabsChanged != null)
            {
                TabsChanged(this, EventArgs.Empty);
            }
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            if (_allSections.Count == 0)
            {
                return;
            }
            Rectangle area = ClientRectangle;
            int x = area.Width * _splitX / 100;
            int y = area.Height * _splitY / 100;
            int half = SplitterWidth / 2;
            switch (_mode)
            {
                case TabGridMode.TwoVertical:
                    _allSections[0].Bounds = new Rectangle(0, 0, x - half, area.Height);
                    _allSections[1].Bounds = new Rectangle(x + half, 0, area.Width - x - half, area.Height);
                    break;
                case TabGridMode.TwoHorizontal:
                    _allSections[0].Bounds = new Rectangle(0, 0, area.Width, y - half);
                    _allSections[1].Bounds = new Rectangle(0, y + half, area.Width, area.Height - y - half);
                    break;
                case TabGridMode.Four:
                    _allSections[0].Bounds = new Rectangle(0, 0, x - half, y - half);
                    _allSections[1].Bounds = new Rectangle(x + half, 0, area.Width - x - half, y - half);
                    _allSections[2].Bounds = new Rectangle(0, y + half, x - half, area.Height - y - half);
                    _allSections[3].Bounds = new Rectangle(x + half, y + half, area.Width - x - half, area.Height - y - half);
                    break;
                default:
                    _allSections[0].Bounds = area;
                    break;
            }
        }

        /// <summary>
        /// The splitters are the gaps between the sections; dragging one moves it.
        /// </summary>
        private bool NearSplitX(int x)
        {
            return (_mode == TabGridMode.TwoVertical || _mode == TabGridMode.Four) && Math.Abs(x - Width * _splitX / 100) <= SplitterWidth;
        }

        private bool NearSplitY(int y)
        {
            return (_mode == TabGridMode.TwoHorizontal || _mode == TabGridMode.Four) && Math.Abs(y - Height * _splitY / 100) <= SplitterWidth;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            _dragX = NearSplitX(e.X);
            _dragY = NearSplitY(e.Y);
            Capture = _dragX || _dragY;
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (_dragX && Width > 0)
            {
                _splitX = Math.Max(10, Math.Min(90, e.X * 100 / Width));
            }
            if (_dragY && Height > 0)
            {
                _splitY = Math.Max(10, Math.Min(90, e.Y * 100 / Height));
            }
            if (_dragX || _dragY)
            {
                PerformLayout();
            }
            bool overX = _dragX || NearSplitX(e.X);
            bool overY = _dragY || NearSplitY(e.Y);
            Cursor = overX && overY ? Cursors.SizeAll : (overX ? Cursors.VSplit : (overY ? Cursors.HSplit : Cursors.Default));
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            _dragX = _dragY = false;
            Capture = false;
        }
    }
}
