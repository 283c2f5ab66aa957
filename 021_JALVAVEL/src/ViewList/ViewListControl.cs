using System;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using JALVAVEL.Windows;

namespace ViewList
{
    /// <summary>
    /// Text rows under a column header, drawn through an off-screen buffer, with a vertical and a
    /// horizontal scroll bar. The rows are held by a ViewListBuffer: the scroll view shows every
    /// line in arrival order, the fixed view one line per key. A subclass turns a row into cells
    /// in GetPrintableData and may draw the rows itself in OnPaint. The view redraws every
    /// UpdateFrequency milliseconds while the buffer has changed.
    /// </summary>
    public class ViewListControl : UserControl
    {
        private const string TimeColumnText = "Time";
        private const string DeltaTimeColumnText = "\u0394t";

        // Created here, not in the constructor: UserControl's constructor already resizes the
        // control, and OnResize needs them.
        protected ViewListBuffer _viewListBuffer = new ViewListBuffer();
        protected MemGraphics memGraphics = new MemGraphics();
        protected Header header = new Header();
        protected VScrollBar vScrollBar1 = new VScrollBar();
        protected HScrollBar hScrollBar1 = new HScrollBar();
        protected Font font = new Font("Segoe UI", 8.25F);

        /// <summary>
        /// Where the next row or cell is drawn.
        /// </summary>
        protected RectangleF printRegion;
        protected Rectangle paintRectangle;
        protected Rectangle[] drawRectangle;
        /// <summary>
        /// The key type that the fixed view is sorted by.
        /// </summary>
        protected IComparable _key;
        protected int _fontSize;
        /// <summary>
        /// Extra pixels between rows.
        /// </summary>
        protected int _lineSpacing;
        /// <summary>
        /// How many rows fit under the header.
        /// </summary>
        protected int _iPrintLength;
        /// <summary>
        /// Set while the view follows new rows: the scroll view then shows the newest ones.
        /// </summary>
        protected bool _bUpdate;

        private Timer _updateTimer = new Timer();
        private bool _fixedView;
        private bool _showGrids;
        private bool _deltaTime;
        private bool _showColor;
        private int _numberFormat = 16;

        public event EventHandler ViewModeChangedToFixed;
        public event EventHandler ViewModeChangedToScroll;
        public event EventHandler ShowGridsChanged;
        public event EventHandler ShowColorsChanged;
        public event EventHandler TimeModeChanged;

        public ViewListControl()
        {
            SuspendLayout();
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.Opaque, true);
            // The vertical bar moves a row at a time, so its Maximum is the last first row.
            vScrollBar1.Dock = DockStyle.Right;
            vScrollBar1.LargeChange = 1;
            vScrollBar1.Maximum = 0;
            vScrollBar1.Visible = false;
            vScrollBar1.ValueChanged += new EventHandler(ScrollBar_ValueChanged);
            hScrollBar1.Dock = DockStyle.Bottom;
            hScrollBar1.SmallChange = 10;
            hScrollBar1.Visible = false;
            hScrollBar1.ValueChanged += new EventHandler(ScrollBar_ValueChanged);
            header.Location = new Point(0, 0);
            header.Name = "header";
            header.SectionWidthChanged += new HeaderSectionWidthEventHandler(header_SectionWidthChanged);
            Controls.Add(vScrollBar1);
            Controls.Add(hScrollBar1);
            Controls.Add(header);
            ResumeLayout(false);

            _updateTimer.Interval = 170;
            _updateTimer.Tick += new EventHandler(updateTimer_Tick);
            _updateTimer.Start();
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public Header ColumnHeaders
        {
            get { return header; }
        }

        /// <summary>
        /// The largest number of rows the scroll view keeps.
        /// </summary>
        public uint MaxSize
        {
            get { return _viewListBuffer.MaxSize; }
            set { lock (_viewListBuffer) { _viewListBuffer.MaxSize = value; } }
        }

        /// <summary>
        /// Milliseconds between redraws while rows come in.
        /// </summary>
        public int UpdateFrequency
        {
            get { return _updateTimer.Interval; }
            set { _updateTimer.Interval = value; }
        }

        public bool FixedView
        {
            get { return _fixedView; }
            set
            {
                _fixedView = value;
                vScrollBar1.Value = 0;
                Invalidate();
            }
        }

        public bool ShowGrids
        {
            get { return _showGrids; }
            set { _showGrids = value; Invalidate(); }
        }

        /// <summary>
        /// Whether the fixed view shows the time since the key's previous frame.
        /// </summary>
        public bool DeltaTime
        {
            get { return _deltaTime; }
            set { _deltaTime = value; Invalidate(); }
        }

        public bool ShowColor
        {
            get { return _showColor; }
            set { _showColor = value; Invalidate(); }
        }

        /// <summary>
        /// 16 or 10: the base numbers are shown in.
        /// </summary>
        public int NumberFormat
        {
            get { return _numberFormat; }
            set { _numberFormat = value; Invalidate(); }
        }

        protected bool bUpdate
        {
            get { return _bUpdate; }
            set { _bUpdate = value; }
        }

        /// <summary>
        /// Adds a line to the scroll view and puts it under key in the fixed view.
        /// </summary>
        public void AddLine(IComparable key, object data, int count)
        {
            lock (_viewListBuffer)
            {
                _viewListBuffer.AddLine(key, data, count);
            }
        }

        /// <summary>
        /// Empties both views.
        /// </summary>
        public void ClearDataValues()
        {
            lock (_viewListBuffer)
            {
                _viewListBuffer.ClearBuffer();
                _viewListBuffer.ClearFixedViewList();
            }
            vScrollBar1.Value = 0;
            Invalidate();
        }

        /// <summary>
        /// Index of the first header section with this text, or -1.
        /// </summary>
        public int FindColumnByText(string text)
        {
            for (int i = 0; i < header.Sections.Count; i++)
            {
                if (header.Sections[i].Text == text)
                {
                    return i;
                }
            }
            return -1;
        }

        /// <summary>
        /// The row under a point, counted from the first row of the view; -1 above the rows.
        /// </summary>
        public int GetItemAtPoint(Point point)
        {
            int top = header.Bottom + _lineSpacing / 2;
            if (point.Y < top)
            {
                return -1;
            }
            return vScrollBar1.Value + (point.Y - top) / (font.Height + _lineSpacing);
        }

        /// <summary>
        /// The cells of a row of the current view, or null where there is none.
        /// </summary>
        protected virtual string[] GetPrintableData(int dataAt, int numberBase)
        {
            object data = _viewListBuffer.GetDataAt(dataAt, FixedView);
            return data == null ? null : new string[] { data.ToString() };
        }

        /// <summary>
        /// Counts the rows that fit under the header.
        /// </summary>
        protected void SetPrintLength()
        {
            int height = ClientSize.Height - header.Bottom - hScrollBar1.Height;
            _iPrintLength = Math.Max(height / Math.Max(font.Height + _lineSpacing, 1), 1);
        }

        /// <summary>
        /// Fits the scroll bars and the header to the rows, the sections and the size of the view.
        /// The fixed view counts the rows its last paint drew, if more than its lines.
        /// </summary>
        protected void SetScrollBarSize()
        {
            SetPrintLength();
            int rows = FixedView ? Math.Max(_viewListBuffer.TotalRowCount, _viewListBuffer.FixedViewListCount) : _viewListBuffer.RowCount;
            int maximum = Math.Max(rows - _iPrintLength, 0);
            if (vScrollBar1.Value > maximum)
            {
                vScrollBar1.Value = maximum;
            }
            vScrollBar1.Maximum = maximum;
            if (_bUpdate && !FixedView)
            {
                vScrollBar1.Value = maximum;
            }

            int viewWidth = ClientSize.Width - (vScrollBar1.Visible ? vScrollBar1.Width : 0);
            int overflow = Math.Max(header.SectionsWidth - viewWidth, 0);
            hScrollBar1.LargeChange = Math.Max(viewWidth / 2, 1);
            if (hScrollBar1.Value > overflow)
            {
                hScrollBar1.Value = overflow;
            }
            hScrollBar1.Maximum = overflow + hScrollBar1.LargeChange - 1;
            hScrollBar1.Visible = overflow > 0;
            header.Width = Math.Max(header.SectionsWidth, viewWidth + hScrollBar1.Value);
        }

        /// <summary>
        /// Draws a row of cells at printRegion, then moves printRegion to the start of the next
        /// row. The cells fill the sections from the one at printRegion.X; a row that starts at
        /// the left edge with fewer cells than sections leaves the first sections empty, so its
        /// last cell stays under the last section.
        /// </summary>
        protected void DrawLine(string[] line, Brush backColor)
        {
            Graphics g = memGraphics.g;
            float x = -hScrollBar1.Value;
            int first = 0;
            while (first < header.Sections.Count && x + header.Sections[first].Width <= printRegion.X)
            {
                x += header.Sections[first++].Width;
            }
            while (first < header.Sections.Count - line.Length)
            {
                x += header.Sections[first++].Width;
            }
            g.FillRectangle(backColor, x, printRegion.Y, Math.Max(ClientRectangle.Width, header.Right) - x, printRegion.Height);

            using (StringFormat format = new StringFormat(StringFormatFlags.NoWrap))
            {
                format.Trimming = StringTrimming.EllipsisCharacter;
                for (int i = 0; i < line.Length && first + i < header.Sections.Count; i++)
                {
                    HeaderSection section = header.Sections[first + i];
                    RectangleF cell = new RectangleF(x, printRegion.Y, section.Width, printRegion.Height);
                    format.Alignment = section.TextAlignment;
                    if (line[i] != null)
                    {
                        g.DrawString(line[i], font, Brushes.Black, cell, format);
                    }
                    if (ShowGrids)
                    {
                        g.DrawLine(Pens.LightGray, cell.Left, cell.Bottom, cell.Right, cell.Bottom);
                        g.DrawLine(Pens.LightGray, cell.Right, cell.Top, cell.Right, cell.Bottom);
                    }
                    x += section.Width;
                }
            }
            printRegion.Y += printRegion.Height;
            printRegion.X = -hScrollBar1.Value;
        }

        /// <summary>
        /// Draws the rows of the current view from the scroll bar's position with
        /// GetPrintableData.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            SetScrollBarSize();
            vScrollBar1.Visible = vScrollBar1.Maximum > 0;
            if (!memGraphics.CanDoubleBuffer())
            {
                return;
            }
            memGraphics.g.FillRectangle(SystemBrushes.Window, ClientRectangle);
            header.Location = new Point(-hScrollBar1.Value, 0);
            printRegion = new RectangleF(-hScrollBar1.Value, header.Bottom + _lineSpacing / 2, 0, font.Height + _lineSpacing);
            lock (_viewListBuffer)
            {
                int row = _viewListBuffer.GetFirstRow(vScrollBar1.Value, _iPrintLength, FixedView);
                for (int i = 0; i < _iPrintLength && row != -1; i++)
                {
                    string[] line = GetPrintableData(row, NumberFormat);
                    if (line != null)
                    {
                        DrawLine(line, ShowColor && i % 2 == 0 ? Brushes.AliceBlue : Brushes.White);
                    }
                    row = _viewListBuffer.GetNextRow(row, FixedView);
                }
            }
            memGraphics.Render(e.Graphics);
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            memGraphics.CreateDoubleBuffer(ClientSize.Width, ClientSize.Height);
            SetPrintLength();
            Invalidate();
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            // Three rows for each notch of the wheel.
            int value = vScrollBar1.Value - e.Delta * 3 / 120;
            vScrollBar1.Value = Math.Max(0, Math.Min(value, vScrollBar1.Maximum));
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                _updateTimer.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Menu handlers

        protected void ShowGridsEh(object sender, EventArgs e)
        {
            ShowGrids = !ShowGrids;
            ShowGridsChanged?.Invoke(this, EventArgs.Empty);
        }

        protected void FixedViewEh(object sender, EventArgs e)
        {
            FixedView = !FixedView;
            if (FixedView)
            {
                ViewModeChangedToFixed?.Invoke(this, EventArgs.Empty);
            }
            else
            {
                ViewModeChangedToScroll?.Invoke(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Switches between absolute and delta time, and renames the time column to match.
        /// </summary>
        protected void DeltaTimeEh(object sender, EventArgs e)
        {
            DeltaTime = !DeltaTime;
            int index = FindColumnByText(DeltaTime ? TimeColumnText : DeltaTimeColumnText);
            if (index >= 0)
            {
                header.Sections[index].Text = DeltaTime ? DeltaTimeColumnText : TimeColumnText;
            }
            TimeModeChanged?.Invoke(this, EventArgs.Empty);
        }

        protected void ClearDataEh(object sender, EventArgs e)
        {
            ClearDataValues();
        }

        /// <summary>
        /// Copies the rows of the current view as text, a line per row and a tab between cells.
        /// </summary>
        protected void CopyToClipBoardEh(object sender, EventArgs e)
        {
            StringBuilder text = new StringBuilder();
            lock (_viewListBuffer)
            {
                int rows = FixedView ? _viewListBuffer.FixedViewListCount : _viewListBuffer.RowCount;
                for (int i = 0; i < rows; i++)
                {
                    string[] line = GetPrintableData(i, NumberFormat);
                    if (line != null)
                    {
                        text.AppendLine(string.Join("\t", line));
                    }
                }
            }
            if (text.Length > 0)
            {
                Clipboard.SetText(text.ToString());
            }
        }

        protected void ShowColorsEh(object sender, EventArgs e)
        {
            ShowColor = !ShowColor;
            ShowColorsChanged?.Invoke(this, EventArgs.Empty);
        }

        #endregion

        private void ScrollBar_ValueChanged(object sender, EventArgs e)
        {
            Invalidate();
        }

        private void header_SectionWidthChanged(object sender, HeaderSectionWidthEventArgs ea)
        {
            Invalidate();
        }

        private void updateTimer_Tick(object sender, EventArgs e)
        {
            if (_viewListBuffer.NewMessage)
            {
                _viewListBuffer.NewMessage = false;
                Invalidate();
            }
        }
    }
}
