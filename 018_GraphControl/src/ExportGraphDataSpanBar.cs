/*
 * Draws a horizontal bar that fills the stretch between StartPoint and StopPoint in ForeColor,
 * with Minimum at the left edge and Maximum at the right. The setters turn each value into an
 * offset from the current Minimum, so Minimum must be set before the start and stop points.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using CanCommon;
using System.Collections.Concurrent;

namespace GraphControl
{
    public class ExportGraphDataSpanBar : Control
    {
        private decimal _startPoint;
        private decimal _stopPoint;
        private IContainer components;
        public decimal Minimum { get; set; }
        public decimal Maximum { get; set; }

        /// <summary>
        /// Stores an offset from Minimum and repaints. The getter returns that offset, so with
        /// Minimum 10, setting 25 reads back 15.
        /// </summary>
        public decimal StartPoint { get => _startPoint; set { _startPoint = value - Minimum; this.Invalidate(); } }
        public decimal StopPoint { get => _stopPoint; set { _stopPoint = value - Minimum; this.Invalidate(); } }

        public ExportGraphDataSpanBar()
        {
            InitializeComponent();
            // ResizeRedraw makes the bar repaint at its new scale whenever the width changes.
            this.SetStyle(ControlStyles.ResizeRedraw, true);
            this.SetStyle(ControlStyles.Selectable, false);
            Maximum = 100;
            ForeColor = Color.LightBlue;
            BackColor = Color.White;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            // Pixels per unit is Width / (Maximum - Minimum). For example, Width 200, range 0 to
            // 100, start 25 and stop 75 give x 50 and width 100. If Maximum equals Minimum, this
            // decimal division throws.
            RectangleF rect = new RectangleF((float)((decimal)Width / (Maximum - Minimum) * _startPoint), 0f, (float)((decimal)Width / (Maximum - Minimum) * (_stopPoint - _startPoint)), Height);

            using (SolidBrush brush = new SolidBrush(ForeColor))
            {
                e.Graphics.FillRectangle(brush, rect);
            }
            base.OnPaint(e);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            components = new Container();
        }
    }
}
