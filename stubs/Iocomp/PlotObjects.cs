// Stand-in for the plot objects of the commercial Iocomp plotting control (Iocomp.Classes):
// axes, data views, labels, legends, annotation lines and data cursors, with the base classes
// that 018 GraphControl casts to. Objects find each other by name through the Plot they are in.
using System.Drawing;
using System.Windows.Forms;
using Iocomp.Delegates;
using Iocomp.Instrumentation.Plotting;
using Iocomp.Types;

namespace Iocomp.Classes
{
    public class PlotObject
    {
        private bool _visible = true;

        public string Name { get; set; } = "";

        public virtual string TitleText { get; set; } = "";

        public bool UserCanEdit { get; set; } = true;

        public bool Visible {
            get => _visible;
            set {
                _visible = value;
                Plot?.MarkDirty();
            }
        }

        /// <summary>The Plot whose collection holds this object, or null.</summary>
        internal Plot Plot { get; set; }
    }

    public class PlotLayoutBase : PlotObject
    {
        /// <summary>Lower orders sit nearer the data view.</summary>
        public int DockOrder { get; set; }
    }

    public class PlotLayoutDockableDataView : PlotLayoutBase
    {
        /// <summary>The data view this object docks to; empty means the first one.</summary>
        public string DockDataViewName { get; set; } = "";

        /// <summary>Part of the data view's height that a stacked axis covers, 0 at the bottom.</summary>
        public double DockPercentStart { get; set; }

        public double DockPercentStop { get; set; } = 1;

        public double DockMargin { get; set; }
    }

    public class PlotLayoutAxis : PlotLayoutDockableDataView
    {
        /// <summary>Stacked axes share one column, each over its DockPercentStart..Stop band.</summary>
        public bool DockForceStacking { get; set; }

        public double DockStackingEndsMargin { get; set; }
    }

    public abstract class PlotAxis : PlotLayoutAxis
    {
        protected PlotAxis()
        {
            ScaleRange = new ScaleRangeLinear(this);
            Tracking = new PlotTracking(this);
        }

        public ScaleRangeLinear ScaleRange { get; }

        public PlotScaleDisplay ScaleDisplay { get; } = new PlotScaleDisplay();

        /// <summary>The scale's label format; the same object as ScaleDisplay.TextFormatting.</summary>
        public TextFormatDouble TextFormatting => ScaleDisplay.TextFormatting;

        public PlotGridLines GridLines { get; } = new PlotGridLines();

        public PlotAxisTitle Title { get; } = new PlotAxisTitle();

        public override string TitleText { get => Title.Text; set => Title.Text = value ?? ""; }

        public PlotTracking Tracking { get; }

        /// <summary>Whether the mouse may scroll or zoom this axis.</summary>
        public bool Enabled { get; set; } = true;

        public bool ContextMenuEnabled { get; set; } = true;

        /// <summary>True after a click on the axis, until another part is clicked or ClearSubFocus.</summary>
        public bool Focused { get; internal set; }

        public Color Color { get; set; } = Color.Black;

        public double Min { get => ScaleRange.Min; set => ScaleRange.Min = value; }

        public double Span { get => ScaleRange.Span; set => ScaleRange.Span = value; }

        public double Max => ScaleRange.Max;
    }

    public class PlotXAxis : PlotAxis
    {
    }

    public class PlotYAxis : PlotAxis
    {
        public event MouseEventHandler Click;

        internal void OnClick(MouseEventArgs e) => Click?.Invoke(this, e);
    }

    public class PlotDataView : PlotLayoutBase
    {
        public PlotDataViewAxesControlStyle AxesControlKeyboardStyle { get; set; } = PlotDataViewAxesControlStyle.MouseBoth;

        public PlotDataViewAxesControlStyle AxesControlWheelStyle { get; set; } = PlotDataViewAxesControlStyle.MouseBoth;

        /// <summary>MouseBoth lets a drag in the view move the Y axes as well as the X axes.</summary>
        public PlotDataViewAxesControlStyle AxesControlMouseStyle { get; set; } = PlotDataViewAxesControlStyle.MouseBoth;

        public PlotFillInside FillInside { get; } = new PlotFillInside();
    }

    /// <summary>A line of text above the data views.</summary>
    public class PlotLabelBasic : PlotLayoutBase
    {
        public string Text { get; set; } = "";

        public Font Font { get; set; } = new Font("Microsoft Sans Serif", 12f);

        public Color ForeColor { get; set; } = Color.Black;
    }

    /// <summary>A list of the channels' names and colours at the right of the plot.</summary>
    public class PlotLegendBasic : PlotLayoutBase
    {
    }

    /// <summary>A line from (X, Y) to (X + Width, Y + Height) in its axes' values.</summary>
    public class PlotAnnotationLine : PlotObject
    {
        public double X { get; set; }

        public double Y { get; set; }

        public double Width { get; set; }

        public double Height { get; set; }

        public int Layer { get; set; }

        public PlotClippingStyle ClippingStyle { get; set; }

        public string XAxisName { get; set; } = "";

        public string YAxisName { get; set; } = "";

        public PlotPen Pen { get; } = new PlotPen();
    }

    /// <summary>A data cursor; hidden until shown. The mouse drags its pointers in DataCursors mode.</summary>
    public abstract class PlotDataCursorBase : PlotObject
    {
        protected PlotDataCursorBase()
        {
            Visible = false;
            Pointer1 = new PlotPointer(this, 0.5);
            Pointer2 = new PlotPointer(this, 0.75);
        }

        public Color Color { get; set; } = Color.Black;

        public PlotPen Line { get; } = new PlotPen();

        public PlotHint Hint { get; } = new PlotHint();

        public PlotPointer Pointer1 { get; }

        public PlotPointer Pointer2 { get; }

        public bool ContextMenuEnabled { get; set; } = true;

        public event MouseEventHandler MouseLeft;

        public event MouseEventHandler MouseRight;

        internal void OnMouse(MouseEventArgs e)
        {
            (e.Button == MouseButtons.Right ? MouseRight : MouseLeft)?.Invoke(this, e);
        }
    }

    /// <summary>Cross-hair cursor: Pointer1 is the X position, Pointer2 the Y position.</summary>
    public class PlotDataCursorXY : PlotDataCursorBase
    {
    }

    /// <summary>
    /// Cursor on one channel: its hint shows the channel's point nearest to the pointer, or for
    /// the two-pointer styles (Period on) the difference between the two pointers' points.
    /// </summary>
    public class PlotDataCursorChannel : PlotDataCursorBase
    {
        public PlotDataCursorMultipleStyle Style { get; set; } = PlotDataCursorMultipleStyle.ValuesXY;

        public string ChannelName { get; set; } = "";

        public string YAxisName { get; set; } = "";

        /// <summary>Puts the hint on the nearest point; otherwise the X under the pointer is shown.</summary>
        public bool SnapToPoint { get; set; }

        public PlotCursorWindow Window { get; } = new PlotCursorWindow();

        public PlotChannelTrace Channel => Plot?.Channels[ChannelName];

        public PlotYAxis YAxis => Plot?.YAxes[YAxisName];

        public event PlotDataCursorCustomizeHintTextEventHandler CustomizeHintText;

        internal void OnCustomizeHintText() => CustomizeHintText?.Invoke(this, new PlotDataCursorCustomizeHintTextEventArgs(this));

        internal bool TwoPointers => Style >= PlotDataCursorMultipleStyle.Period && Style <= PlotDataCursorMultipleStyle.InverseDeltaY;
    }
}
