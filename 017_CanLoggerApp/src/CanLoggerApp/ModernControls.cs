using System;
using System.Drawing;
using System.Windows.Forms;

namespace CanLoggerApp
{
    /// <summary>
    /// Flat look shared by the program's tool strips: no rounded edges and no border line.
    /// </summary>
    internal class ModernToolStripRenderer : ToolStripProfessionalRenderer
    {
        public ModernToolStripRenderer()
        {
            RoundedEdges = false;
        }

        protected override void OnRenderToolStripBorder(ToolStripRenderEventArgs e)
        {
        }
    }

    /// <summary>
    /// The main window's tool strip with the large icon buttons.
    /// </summary>
    public class ModernMainToolStrip : ToolStrip
    {
        public ModernMainToolStrip()
        {
            Renderer = new ModernToolStripRenderer();
            GripStyle = ToolStripGripStyle.Hidden;
            BackColor = Color.White;
        }
    }

    /// <summary>
    /// The small tool strip at the top of a tab page.
    /// </summary>
    public class ModernTabToolStrip : ToolStrip
    {
        public ModernTabToolStrip()
        {
            Renderer = new ModernToolStripRenderer();
            GripStyle = ToolStripGripStyle.Hidden;
            BackColor = SystemColors.Window;
        }
    }

    /// <summary>
    /// A thin line under a tab page's tool strip.
    /// </summary>
    public class ModernToolbarDivider : Control
    {
        public ModernToolbarDivider()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
            Height = 3;
            TabStop = false;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            using (Pen pen = new Pen(SystemColors.ControlLight))
            {
                int y = Height / 2;
                e.Graphics.DrawLine(pen, 0, y, Width, y);
            }
        }
    }

    /// <summary>
    /// Owner-drawn tab control. The selected tab of a highlighted control is drawn in the accent
    /// colour, so the active section of a split view stands out.
    /// </summary>
    public class ModernTabControl : TabControl
    {
        private static readonly Color AccentColor = Color.FromArgb(0, 120, 215);
        private bool _highlighted;

        public ModernTabControl()
        {
            DrawMode = TabDrawMode.OwnerDrawFixed;
        }

        public bool Highlighted
        {
            get { return _highlighted; }
            set
            {
                if (_highlighted != value)
                {
                    _highlighted = value;
                    Invalidate();
                }
            }
        }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            base.OnDrawItem(e);
            if (e.Index < 0 || e.Index >= TabPages.Count)
            {
                return;
            }
            bool selected = e.Index == SelectedIndex;
            Color back = selected && _highlighted ? AccentColor : (selected ? SystemColors.Window : SystemColors.Control);
            Color fore = selected && _highlighted ? Color.White : SystemColors.ControlText;
            using (SolidBrush brush = new SolidBrush(back))
            {
                e.Graphics.FillRectangle(brush, e.Bounds);
            }
            TextRenderer.DrawText(e.Graphics, TabPages[e.Index].Text, Font, e.Bounds, fore,
                TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine);
        }
    }

    /// <summary>
    /// Flat dialog button; the main button of a dialog is drawn in the accent colour.
    /// </summary>
    public class ModernButtonDefault : Button
    {
        private bool _isMainButton;

        public ModernButtonDefault()
        {
            FlatStyle = FlatStyle.Flat;
            FlatAppearance.BorderColor = SystemColors.ControlDark;
        }

        public bool IsMainButton
        {
            get { return _isMainButton; }
            set
            {
                _isMainButton = value;
                BackColor = value ? Color.FromArgb(0, 120, 215) : SystemColors.Control;
                ForeColor = value ? Color.White : SystemColors.ControlText;
            }
        }
    }

    /// <summary>
    /// Text box with the flat single-line border of the other modern controls.
    /// </summary>
    public class ModernTextBox : TextBox
    {
        public ModernTextBox()
        {
            BorderStyle = BorderStyle.FixedSingle;
        }
    }
}
