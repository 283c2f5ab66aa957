// Stand-in for the plot control of the commercial Iocomp plotting control
// (Iocomp.Instrumentation.Plotting.Plot): holds the channels, axes, cursors and the rest, follows
// new points with tracking axes, runs the toolbar's commands, and writes the data as CSV
// (SaveDataToFile) and the settings as name=value lines (SavePropertiesToFile).
// Drawing and the mouse are in PlotDrawing.cs.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Iocomp.Classes;
using Iocomp.Delegates;
using Iocomp.Types;

namespace Iocomp.Instrumentation.Plotting
{
    public partial class Plot : Control
    {
        private readonly Timer _frameTimer = new Timer();
        private volatile bool _dirty = true;
        private int _loading;
        private double _updateFrameRate;

        public Plot()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
            Channels = new PlotChannelCollection(this);
            XAxes = new PlotObjectCollection<PlotXAxis>(this);
            YAxes = new PlotObjectCollection<PlotYAxis>(this);
            DataCursors = new PlotObjectCollection<PlotDataCursorBase>(this);
            Annotations = new PlotObjectCollection<PlotAnnotationLine>(this);
            DataViews = new PlotObjectCollection<PlotDataView>(this);
            Labels = new PlotObjectCollection<PlotLabelBasic>(this);
            Legends = new PlotObjectCollection<PlotLegendBasic>(this);
            PrintAdapter = new PlotPrintAdapter(this);
            SnapShot = new PlotSnapShot(this);
            _frameTimer.Tick += (sender, e) => {
                if (_dirty && _loading == 0) {
                    _dirty = false;
                    Invalidate();
                }
            };
            UpdateFrameRate = 20;
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public PlotChannelCollection Channels { get; }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public PlotObjectCollection<PlotXAxis> XAxes { get; }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public PlotObjectCollection<PlotYAxis> YAxes { get; }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public PlotObjectCollection<PlotDataCursorBase> DataCursors { get; }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public PlotObjectCollection<PlotAnnotationLine> Annotations { get; }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public PlotObjectCollection<PlotDataView> DataViews { get; }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public PlotObjectCollection<PlotLabelBasic> Labels { get; }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public PlotObjectCollection<PlotLegendBasic> Legends { get; }

        public PlotBorder Border { get; } = new PlotBorder();

        public Color DefaultGridLineColor { get; set; } = Color.Gray;

        public PlotToolBarAdapter ToolBarAdapter { get; } = new PlotToolBarAdapter();

        public PlotPrintAdapter PrintAdapter { get; }

        public PlotSnapShot SnapShot { get; }

        /// <summary>Redraws per second, at most, while points come in.</summary>
        public double UpdateFrameRate {
            get => _updateFrameRate;
            set {
                _updateFrameRate = value;
                _frameTimer.Interval = Math.Max(1, (int)(1000 / Math.Max(value, 0.1)));
            }
        }

        /// <summary>Raised when an axis range changes; the sender is its ScaleRangeLinear.</summary>
        public event PlotPropertyChangedEventHandler PropertyChanged;

        /// <summary>Holds drawing back while objects are set up; LoadingEnd draws.</summary>
        public void LoadingBegin() => _loading++;

        public void LoadingEnd()
        {
            _loading = Math.Max(0, _loading - 1);
            MarkDirty();
        }

        public void ClearAllData()
        {
            foreach (PlotChannelTrace channel in Channels) {
                channel.Clear();
            }
        }

        public void ClearSubFocus()
        {
            foreach (PlotAxis axis in Axes()) {
                axis.Focused = false;
            }
        }

        /// <summary>
        /// Writes every channel's points as CSV: a header of "name X" and "name Y" per channel,
        /// then one row per point index, with empty cells where a channel has fewer points.
        /// Numbers in the invariant culture.
        /// </summary>
        public void SaveDataToFile(string fileName)
        {
            List<PlotChannelTrace> channels = Channels.ToList();
            List<PlotDataPoint[]> points = channels.Select(c => Enumerable.Range(0, c.Count).Select(i => c[i]).ToArray()).ToList();
            using (StreamWriter writer = new StreamWriter(fileName, false, new UTF8Encoding(false))) {
                writer.WriteLine(string.Join(",", channels.SelectMany(c => new[] { CsvText(c.Name + " X"), CsvText(c.Name + " Y") })));
                int rows = points.Count == 0 ? 0 : points.Max(p => p.Length);
                for (int row = 0; row < rows; row++) {
                    writer.WriteLine(string.Join(",", points.SelectMany(p => row < p.Length
                        ? new[] { p[row].X.ToString("R", CultureInfo.InvariantCulture), p[row].Y.ToString("R", CultureInfo.InvariantCulture) }
                        : new[] { "", "" })));
                }
            }
        }

        /// <summary>
        /// Writes the plot's settings as "Collection[name].Property=value" lines, values in the
        /// invariant culture; points are not written.
        /// </summary>
        public void SavePropertiesToFile(string fileName)
        {
            using (StreamWriter writer = new StreamWriter(fileName, false, new UTF8Encoding(false))) {
                writer.WriteLine("BackColor=" + Invariant(BackColor));
                writer.WriteLine("ForeColor=" + Invariant(ForeColor));
                writer.WriteLine("DefaultGridLineColor=" + Invariant(DefaultGridLineColor));
                writer.WriteLine("UpdateFrameRate=" + Invariant(UpdateFrameRate));
                WriteProperties(writer, "Border", Border, 0);
                WriteProperties(writer, "ToolBarAdapter", ToolBarAdapter, 0);
                WriteProperties(writer, "PrintAdapter", PrintAdapter, 0);
                foreach (var collection in new (string, IEnumerable<PlotObject>)[] {
                    ("DataViews", DataViews), ("XAxes", XAxes), ("YAxes", YAxes), ("Channels", Channels),
                    ("DataCursors", DataCursors), ("Annotations", Annotations), ("Labels", Labels), ("Legends", Legends) }) {
                    foreach (PlotObject item in collection.Item2) {
                        WriteProperties(writer, collection.Item1 + "[" + item.Name + "]", item, 0);
                    }
                }
            }
        }

        private static void WriteProperties(TextWriter writer, string path, object owner, int depth)
        {
            foreach (PropertyInfo property in owner.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance)) {
                Type type = property.PropertyType;
                if (property.GetIndexParameters().Length > 0 || typeof(PlotObject).IsAssignableFrom(type)) {
                    continue;
                }
                object value = property.GetValue(owner);
                if (type.IsPrimitive || type.IsEnum || type == typeof(string) || type == typeof(Color) || type == typeof(Font)) {
                    writer.WriteLine(path + "." + property.Name + "=" + Invariant(value));
                } else if (value != null && type.Namespace == typeof(PlotObject).Namespace && depth < 4) {
                    WriteProperties(writer, path + "." + property.Name, value, depth + 1);
                }
            }
        }

        private static string Invariant(object value) => value == null ? "" : TypeDescriptor.GetConverter(value).ConvertToInvariantString(value);

        private static string CsvText(string text) => text.IndexOfAny(new[] { ',', '"', '\n', '\r' }) < 0 ? text : "\"" + text.Replace("\"", "\"\"") + "\"";

        internal void MarkDirty() => _dirty = true;

        internal void OnPropertyChanged(object sender, string name) => PropertyChanged?.Invoke(sender, new Classes.PropertyChangedEventArgs(name));

        /// <summary>A tracking X axis moves to show the new point at its right end, keeping its span; a tracking Y axis widens to hold it.</summary>
        internal void OnPointAdded(PlotChannelTrace channel, double x, double y)
        {
            PlotXAxis xAxis = channel.XAxis;
            if (xAxis != null && xAxis.Tracking.Enabled && x > xAxis.Max) {
                xAxis.Min = x - xAxis.Span;
            }
            PlotYAxis yAxis = channel.YAxis;
            if (yAxis != null && yAxis.Tracking.Enabled && yAxis.Span > 0) {
                if (y > yAxis.Max) {
                    yAxis.Span = y - yAxis.Min;
                } else if (y < yAxis.Min) {
                    yAxis.Span = yAxis.Max - y;
                    yAxis.Min = y;
                }
            }
            MarkDirty();
        }

        internal IEnumerable<PlotAxis> Axes() => XAxes.Cast<PlotAxis>().Concat(YAxes);

        /// <summary>The plot drawn at its present size.</summary>
        internal Bitmap CreateSnapShot()
        {
            Bitmap image = new Bitmap(Math.Max(1, Width), Math.Max(1, Height));
            using (Graphics graphics = Graphics.FromImage(image)) {
                Render(graphics, new Rectangle(0, 0, image.Width, image.Height));
            }
            return image;
        }

        /// <summary>What a PlotToolBarStandard button does.</summary>
        internal void RunCommand(PlotToolBarCommandStyle command)
        {
            switch (command) {
            case PlotToolBarCommandStyle.Resume:
            case PlotToolBarCommandStyle.Pause:
                foreach (PlotAxis axis in Axes()) {
                    axis.Tracking.Enabled = command == PlotToolBarCommandStyle.Resume;
                }
                break;
            case PlotToolBarCommandStyle.ScrollAxesEnabled:
            case PlotToolBarCommandStyle.ZoomAxesEnabled:
                ToolBarAdapter.ZoomAxes = command == PlotToolBarCommandStyle.ZoomAxesEnabled;
                break;
            case PlotToolBarCommandStyle.ZoomIn:
            case PlotToolBarCommandStyle.ZoomOut:
                double factor = command == PlotToolBarCommandStyle.ZoomIn ? 0.5 : 2;
                foreach (PlotAxis axis in Axes()) {
                    double middle = axis.Min + axis.Span / 2;
                    axis.Span *= factor;
                    axis.Min = middle - axis.Span / 2;
                }
                break;
            case PlotToolBarCommandStyle.Select:
                ToolBarAdapter.DataViewMouseMode = PlotDataViewMouseMode.PanAndZoom;
                break;
            case PlotToolBarCommandStyle.ZoomBox:
                ToolBarAdapter.DataViewMouseMode = PlotDataViewMouseMode.ZoomBox;
                break;
            case PlotToolBarCommandStyle.DataCursor:
                ToolBarAdapter.DataViewMouseMode = PlotDataViewMouseMode.DataCursors;
                foreach (PlotDataCursorBase cursor in DataCursors) {
                    cursor.Visible = true;
                }
                break;
            case PlotToolBarCommandStyle.Edit:
                using (Form form = new Form { Text = Name, Width = 400, Height = 500 }) {
                    form.Controls.Add(new PropertyGrid { Dock = DockStyle.Fill, SelectedObject = this });
                    form.ShowDialog(this);
                }
                break;
            case PlotToolBarCommandStyle.Copy:
                using (Bitmap image = CreateSnapShot()) {
                    Clipboard.SetImage(image);
                }
                break;
            case PlotToolBarCommandStyle.Save:
                using (SaveFileDialog dialog = new SaveFileDialog { Filter = "PNG image (*.png)|*.png", DefaultExt = "png" }) {
                    if (dialog.ShowDialog(this) == DialogResult.OK) {
                        SnapShot.Save(dialog.FileName, ImageFormat.Png);
                    }
                }
                break;
            case PlotToolBarCommandStyle.Print:
            case PlotToolBarCommandStyle.Preview:
                PrintAdapter.Print(command == PlotToolBarCommandStyle.Preview);
                break;
            }
            MarkDirty();
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            _frameTimer.Start();
        }

        protected override void OnHandleDestroyed(EventArgs e)
        {
            _frameTimer.Stop();
            base.OnHandleDestroyed(e);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) {
                _frameTimer.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
