// Stand-in for the settings objects of the commercial Iocomp plotting control (Iocomp.Classes):
// scale range and display, grid lines, titles, tracking, pens, cursor parts, adapters. Each
// holds what 018 GraphControl and 009 WindowsApplication1 set; the Plot reads them to draw.
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.Globalization;
using System.Windows.Forms;
using Iocomp.Instrumentation.Plotting;
using Iocomp.Types;

namespace Iocomp.Classes
{
    public class PropertyChangedEventArgs : EventArgs
    {
        public PropertyChangedEventArgs(string name) { Name = name; }

        public string Name { get; }
    }

    public class PlotDataCursorCustomizeHintTextEventArgs : EventArgs
    {
        public PlotDataCursorCustomizeHintTextEventArgs(PlotDataCursorChannel dataCursor) { DataCursor = dataCursor; }

        public PlotDataCursorChannel DataCursor { get; }
    }

    /// <summary>
    /// An axis's range. A change of Min or Span is reported through the Plot's PropertyChanged
    /// with this object as sender and the property's name.
    /// </summary>
    public class ScaleRangeLinear
    {
        private readonly PlotAxis _axis;
        private double _min;
        private double _span = 10;

        internal ScaleRangeLinear(PlotAxis axis) { _axis = axis; }

        public double Min { get => _min; set => Set(ref _min, value, nameof(Min)); }

        public double Span { get => _span; set => Set(ref _span, value, nameof(Span)); }

        public double Max => _min + _span;

        private void Set(ref double field, double value, string name)
        {
            if (field == value) {
                return;
            }
            field = value;
            Plot plot = _axis.Plot;
            if (plot != null) {
                plot.MarkDirty();
                plot.OnPropertyChanged(this, name);
            }
        }
    }

    /// <summary>
    /// Label text of an axis: Precision decimals, all the digits needed when PrecisionStyle is
    /// Numerical, or a date (X read as an OLE date in days) when Style is UTDateTime.
    /// </summary>
    public class TextFormatDouble
    {
        public int Precision { get; set; } = 2;

        public PrecisionStyle PrecisionStyle { get; set; }

        public TextFormatDoubleStyle Style { get; set; }

        public string DateTimeFormat { get; set; } = "G";

        internal string Format(double value)
        {
            if (Style == TextFormatDoubleStyle.UTDateTime && value > -657435.0 && value < 2958466.0) {
                return DateTime.FromOADate(value).ToString(DateTimeFormat, CultureInfo.CurrentCulture);
            }
            if (PrecisionStyle == PrecisionStyle.Numerical) {
                return value.ToString("G", CultureInfo.CurrentCulture);
            }
            return value.ToString("F" + Math.Max(0, Math.Min(15, Precision)), CultureInfo.CurrentCulture);
        }
    }

    public class PlotScaleGeneratorAuto
    {
        /// <summary>Step between labels; 0 or less lets the plot choose a round step.</summary>
        public double DesiredIncrement { get; set; }

        /// <summary>Labels only the two ends of the range.</summary>
        public bool FixedMinMaxMajors { get; set; }

        public int MinorCount { get; set; } = 1;
    }

    public class PlotScaleGeneratorFixed
    {
        /// <summary>Number of evenly spread labels, ends included.</summary>
        public int MajorCount { get; set; } = 5;

        public int MinorCount { get; set; } = 1;
    }

    public class PlotTick
    {
        public Color Color { get; set; } = Color.Black;

        public Color ForeColor { get; set; } = Color.Black;
    }

    public class PlotScaleDisplay
    {
        public double TextWidthMinValue { get; set; }

        public bool TextWidthMinAuto { get; set; }

        public double LineThickness { get; set; } = 1;

        public TextRotation TextRotation { get; set; }

        public ScaleGeneratorStyle GeneratorStyle { get; set; }

        public PlotScaleGeneratorAuto GeneratorAuto { get; } = new PlotScaleGeneratorAuto();

        public PlotScaleGeneratorFixed GeneratorFixed { get; } = new PlotScaleGeneratorFixed();

        public TextFormatDouble TextFormatting { get; } = new TextFormatDouble();

        public PlotTick TickMajor { get; } = new PlotTick();

        public PlotTick TickMid { get; } = new PlotTick();

        public PlotTick TickMinor { get; } = new PlotTick();
    }

    public class PlotGridLine
    {
        public double Thickness { get; set; } = 1;

        public bool Visible { get; set; }
    }

    public class PlotGridLines
    {
        /// <summary>Empty uses the Plot's DefaultGridLineColor.</summary>
        public Color Color { get; set; } = Color.Empty;

        public PlotGridLine Major { get; } = new PlotGridLine { Visible = true };

        public PlotGridLine Minor { get; } = new PlotGridLine();
    }

    public class PlotTextAlignment
    {
        public double Margin { get; set; }

        public StringAlignment Style { get; set; } = StringAlignment.Center;
    }

    public class PlotTextLayout
    {
        public PlotTextAlignment AlignmentVertical { get; } = new PlotTextAlignment();

        public PlotTextAlignment AlignmentHorizontal { get; } = new PlotTextAlignment();
    }

    public class PlotAxisTitle
    {
        public string Text { get; set; } = "";

        public bool Visible { get; set; }

        public Font Font { get; set; } = new Font("Microsoft Sans Serif", 9f);

        public Color ForeColor { get; set; } = Color.Black;

        public double MarginSpacing { get; set; }

        public double MarginOuter { get; set; }

        public PlotAutoRotation TextRotation { get; set; }

        public PlotTextLayout TextLayout { get; } = new PlotTextLayout();
    }

    /// <summary>
    /// While Enabled, an X axis follows new points (its span kept) and a Y axis widens to hold
    /// them. Switching back on restores the range seen at the pause when RestoreValuesOnResume.
    /// </summary>
    public class PlotTracking
    {
        private readonly PlotAxis _axis;
        private bool _enabled = true;
        private double _pausedMin, _pausedSpan;

        internal PlotTracking(PlotAxis axis) { _axis = axis; }

        public bool Enabled {
            get => _enabled;
            set {
                if (_enabled == value) {
                    return;
                }
                _enabled = value;
                if (!value) {
                    _pausedMin = _axis.Min;
                    _pausedSpan = _axis.Span;
                } else if (RestoreValuesOnResume) {
                    _axis.Min = _pausedMin;
                    _axis.Span = _pausedSpan;
                }
            }
        }

        public bool RestoreValuesOnResume { get; set; }

        public PlotTrackingStyle Style { get; set; }
    }

    public class PlotPen
    {
        public Color Color { get; set; } = Color.Black;

        public double Thickness { get; set; } = 1;
    }

    public class PlotFill
    {
        public PlotPen Pen { get; } = new PlotPen();
    }

    public class PlotHint
    {
        /// <summary>Height of the hint in the data view, 0 at the top to 1 at the bottom.</summary>
        public double Position { get; set; } = 0.1;

        public PlotFill Fill { get; } = new PlotFill();
    }

    /// <summary>A cursor's pointer, at a fraction of the data view: 0 at the left (or bottom), 1 at the right (or top).</summary>
    public class PlotPointer
    {
        private readonly PlotObject _owner;
        private double _position;

        internal PlotPointer(PlotObject owner, double position)
        {
            _owner = owner;
            _position = position;
        }

        public double Position {
            get => _position;
            set {
                _position = value;
                _owner.Plot?.MarkDirty();
            }
        }

        public bool Visible { get; set; } = true;
    }

    public class PlotCursorWindow
    {
        public PlotPen Line { get; } = new PlotPen();

        public bool Visible { get; set; }
    }

    public class PlotTrace
    {
        public double Thickness { get; set; } = 1;
    }

    public class PlotMarkers
    {
        public bool Visible { get; set; }

        public int Size { get; set; } = 3;
    }

    public class PlotFillInside
    {
        public bool Visible { get; set; } = true;

        public bool GridShowLeft { get; set; } = true;

        public bool GridShowRight { get; set; } = true;

        public bool GridShowTop { get; set; } = true;

        public bool GridShowBottom { get; set; } = true;
    }

    public class PlotBorder
    {
        public BorderStyleControl Style { get; set; }
    }

    /// <summary>What a mouse drag in a data view does; ZoomAxes makes axis drags zoom instead of scroll.</summary>
    public class PlotToolBarAdapter
    {
        public PlotDataViewMouseMode DataViewMouseMode { get; set; }

        internal bool ZoomAxes { get; set; }
    }

    /// <summary>Prints the plot as it is drawn, one page, fitted to the margins.</summary>
    public class PlotPrintAdapter
    {
        private readonly Plot _plot;

        internal PlotPrintAdapter(Plot plot) { _plot = plot; }

        public string DocumentName { get; set; } = "Plot";

        internal void Print(bool preview)
        {
            using (Bitmap image = _plot.CreateSnapShot())
            using (PrintDocument document = new PrintDocument { DocumentName = DocumentName }) {
                document.PrintPage += (s, e) => {
                    Rectangle page = e.MarginBounds;
                    double scale = Math.Min((double)page.Width / image.Width, (double)page.Height / image.Height);
                    e.Graphics.DrawImage(image, page.X, page.Y, (int)(image.Width * scale), (int)(image.Height * scale));
                };
                if (preview) {
                    using (PrintPreviewDialog dialog = new PrintPreviewDialog { Document = document }) {
                        dialog.ShowDialog(_plot);
                    }
                } else {
                    using (PrintDialog dialog = new PrintDialog { Document = document }) {
                        if (dialog.ShowDialog(_plot) == DialogResult.OK) {
                            document.Print();
                        }
                    }
                }
            }
        }
    }

    public class PlotSnapShot
    {
        private readonly Plot _plot;

        internal PlotSnapShot(Plot plot) { _plot = plot; }

        /// <summary>Saves the plot as drawn at its present size.</summary>
        public void Save(string fileName, ImageFormat format)
        {
            using (Bitmap image = _plot.CreateSnapShot()) {
                image.Save(fileName, format);
            }
        }
    }
}
