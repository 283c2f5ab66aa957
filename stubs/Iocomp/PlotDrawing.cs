// Stand-in for the drawing and mouse handling of the commercial Iocomp plotting control
// (Iocomp.Instrumentation.Plotting.Plot): GDI+ on the control. Data views share the height;
// each has its Y axes in columns at the left (stacked axes share one column, each over its
// band), its X axes below, and draws grid lines, annotation lines, the traces as plain lines
// and the data cursors with their hints. The mouse drags cursors, scrolls axes and views, and
// draws zoom boxes.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;
using Iocomp.Classes;
using Iocomp.Types;

namespace Iocomp.Instrumentation.Plotting
{
    public partial class Plot
    {
        private const int Gap = 10, TickLength = 5;

        private sealed class AxisBox
        {
            public PlotAxis Axis;
            public Rectangle Box;
            public Rectangle Band;
        }

        private sealed class ViewBox
        {
            public PlotDataView View;
            public Rectangle Data;
            public List<AxisBox> Axes = new List<AxisBox>();
        }

        private sealed class CursorHit
        {
            public PlotDataCursorBase Cursor;
            public bool Second;
            public RectangleF Line;
            public ViewBox View;
        }

        private sealed class DragRange
        {
            public PlotAxis Axis;
            public double Min, Span;
            public int Length;
            public bool Horizontal;
        }

        private List<ViewBox> _layout = new List<ViewBox>();
        private List<CursorHit> _cursorHits = new List<CursorHit>();
        private CursorHit _dragCursor;
        private List<DragRange> _dragRanges;
        private bool _dragAxis;
        private ViewBox _zoomView;
        private Point _dragStart;
        private Rectangle _zoomBox;

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (_loading == 0) {
                Render(e.Graphics, ClientRectangle);
            }
        }

        internal void Render(Graphics g, Rectangle bounds)
        {
            g.Clear(BackColor);
            Rectangle area = bounds;
            if (Border.Style == BorderStyleControl.Raised) {
                ControlPaint.DrawBorder3D(g, bounds, Border3DStyle.Raised);
                area.Inflate(-2, -2);
            }
            foreach (PlotLabelBasic label in Labels.Where(l => l.Visible && !string.IsNullOrEmpty(l.Text)).OrderBy(l => l.DockOrder)) {
                int height = (int)Math.Ceiling(g.MeasureString(label.Text, label.Font).Height);
                using (Brush brush = new SolidBrush(label.ForeColor))
                using (StringFormat format = new StringFormat { Alignment = StringAlignment.Center }) {
                    g.DrawString(label.Text, label.Font, brush, new RectangleF(area.X, area.Y, area.Width, height), format);
                }
                area.Y += height;
                area.Height -= height;
            }
            if (Legends.Any(l => l.Visible)) {
                const int legendWidth = 130;
                DrawLegend(g, new Rectangle(area.Right - legendWidth, area.Y + Gap, legendWidth, area.Height - Gap));
                area.Width -= legendWidth;
            }
            _layout = LayoutViews(g, area);
            _cursorHits = new List<CursorHit>();
            foreach (ViewBox view in _layout) {
                DrawView(g, view);
            }
            if (_zoomView != null) {
                using (Pen pen = new Pen(ForeColor) { DashStyle = DashStyle.Dash }) {
                    g.DrawRectangle(pen, _zoomBox);
                }
            }
        }

        private void DrawLegend(Graphics g, Rectangle box)
        {
            int y = box.Y;
            foreach (PlotChannelTrace channel in Channels.Where(c => c.Visible)) {
                using (Brush brush = new SolidBrush(channel.Color)) {
                    g.FillRectangle(brush, box.X + 4, y + 4, 12, 8);
                }
                using (Brush brush = new SolidBrush(ForeColor)) {
                    g.DrawString(string.IsNullOrEmpty(channel.TitleText) ? channel.Name : channel.TitleText, Font, brush, box.X + 20, y);
                }
                y += Font.Height + 2;
            }
        }

        private List<ViewBox> LayoutViews(Graphics g, Rectangle area)
        {
            List<ViewBox> layout = new List<ViewBox>();
            List<PlotDataView> views = DataViews.Where(v => v.Visible).ToList();
            PlotDataView first = DataViews.Count > 0 ? DataViews[0] : null;
            int viewHeight = area.Height / Math.Max(1, views.Count);
            for (int index = 0; index < views.Count; index++) {
                Rectangle bounds = new Rectangle(area.X, area.Y + index * viewHeight, area.Width, viewHeight);
                ViewBox view = new ViewBox { View = views[index] };
                List<PlotXAxis> xAxes = XAxes.Where(a => a.Visible && DocksTo(a, view.View, first)).OrderBy(a => a.DockOrder).ToList();
                List<PlotYAxis> yAxes = YAxes.Where(a => a.Visible && DocksTo(a, view.View, first)).ToList();

                // Column 0 sits next to the data; the stacked axes share the first column.
                List<List<PlotYAxis>> columns = yAxes.Where(a => !a.DockForceStacking).OrderBy(a => a.DockOrder).Select(a => new List<PlotYAxis> { a }).ToList();
                List<PlotYAxis> stacked = yAxes.Where(a => a.DockForceStacking).ToList();
                if (stacked.Count > 0) {
                    columns.Insert(0, stacked);
                }
                List<int> widths = columns.Select(c => c.Max(a => YAxisWidth(g, a))).ToList();
                List<int> heights = xAxes.Select(a => XAxisHeight(g, a)).ToList();
                int left = bounds.X + widths.Sum();
                view.Data = new Rectangle(left, bounds.Y + Gap, Math.Max(1, bounds.Right - 2 * Gap - left), Math.Max(1, bounds.Height - Gap - heights.Sum()));

                int right = view.Data.Left;
                for (int column = 0; column < columns.Count; column++) {
                    right -= widths[column];
                    foreach (PlotYAxis axis in columns[column]) {
                        Rectangle band = axis.DockForceStacking ? Band(view.Data, axis) : view.Data;
                        view.Axes.Add(new AxisBox { Axis = axis, Band = band, Box = new Rectangle(right, band.Y, widths[column], band.Height) });
                    }
                }
                int top = view.Data.Bottom;
                for (int row = 0; row < xAxes.Count; row++) {
                    view.Axes.Add(new AxisBox { Axis = xAxes[row], Band = view.Data, Box = new Rectangle(view.Data.X, top, view.Data.Width, heights[row]) });
                    top += heights[row];
                }
                layout.Add(view);
            }
            return layout;
        }

        private static bool DocksTo(PlotLayoutDockableDataView item, PlotDataView view, PlotDataView first)
            => item.DockDataViewName == view.Name || (string.IsNullOrEmpty(item.DockDataViewName) && view == first);

        private static Rectangle Band(Rectangle data, PlotLayoutDockableDataView axis)
        {
            int top = data.Bottom - (int)(axis.DockPercentStop * data.Height);
            int bottom = data.Bottom - (int)(axis.DockPercentStart * data.Height);
            return new Rectangle(data.X, top, data.Width, Math.Max(1, bottom - top));
        }

        private int YAxisWidth(Graphics g, PlotAxis axis)
        {
            float labels = Math.Max(g.MeasureString(axis.TextFormatting.Format(axis.Min), Font).Width, g.MeasureString(axis.TextFormatting.Format(axis.Max), Font).Width);
            float title = 0;
            if (axis.Title.Visible && axis.TitleText.Length > 0) {
                SizeF size = g.MeasureString(axis.TitleText, axis.Title.Font);
                title = (axis.Title.TextRotation == PlotAutoRotation.Local ? size.Width : size.Height) + 4;
            }
            return (int)Math.Ceiling(labels + title) + TickLength + 4;
        }

        private int XAxisHeight(Graphics g, PlotAxis axis)
        {
            float height = g.MeasureString(axis.TextFormatting.Format(axis.Min), Font).Height + TickLength + 2;
            if (axis.Title.Visible && axis.TitleText.Length > 0) {
                height += g.MeasureString(axis.TitleText, axis.Title.Font).Height + 2;
            }
            return (int)Math.Ceiling(height);
        }

        /// <summary>Label values: Fixed spreads MajorCount evenly; Auto steps by DesiredIncrement or a round step.</summary>
        private static List<double> Ticks(PlotAxis axis)
        {
            double min = Math.Min(axis.Min, axis.Max), max = Math.Max(axis.Min, axis.Max), span = max - min;
            List<double> ticks = new List<double>();
            if (!(span > 0) || double.IsInfinity(span)) {
                return ticks;
            }
            PlotScaleDisplay display = axis.ScaleDisplay;
            if (display.GeneratorStyle == ScaleGeneratorStyle.Fixed) {
                int count = Math.Max(2, display.GeneratorFixed.MajorCount);
                return Enumerable.Range(0, count).Select(i => min + span * i / (count - 1)).ToList();
            }
            if (display.GeneratorAuto.FixedMinMaxMajors) {
                return new List<double> { min, max };
            }
            double step = display.GeneratorAuto.DesiredIncrement;
            if (!(step > 0) || span / step > 50) {
                double raw = span / 5, magnitude = Math.Pow(10, Math.Floor(Math.Log10(raw))), n = raw / magnitude;
                step = (n < 1.5 ? 1 : n < 3 ? 2 : n < 7 ? 5 : 10) * magnitude;
            }
            for (double value = Math.Ceiling(min / step) * step; value <= max + step * 1e-9; value += step) {
                ticks.Add(Math.Abs(value) < step * 1e-9 ? 0 : value);
            }
            return ticks;
        }

        private static float Clamp(double value) => (float)Math.Max(-1e5, Math.Min(1e5, double.IsNaN(value) ? 0 : value));

        private static float MapX(PlotAxis axis, Rectangle data, double x) => Clamp(data.Left + (x - axis.Min) / axis.Span * data.Width);

        private static float MapY(PlotAxis axis, Rectangle band, double y) => Clamp(band.Bottom - (y - axis.Min) / axis.Span * band.Height);

        private static AxisBox Find(ViewBox view, PlotAxis axis) => axis == null ? null : view.Axes.FirstOrDefault(b => b.Axis == axis);

        private void DrawView(Graphics g, ViewBox view)
        {
            Rectangle data = view.Data;
            foreach (AxisBox box in view.Axes.Where(b => b.Axis.GridLines.Major.Visible)) {
                PlotAxis axis = box.Axis;
                using (Pen pen = new Pen(axis.GridLines.Color.IsEmpty ? DefaultGridLineColor : axis.GridLines.Color, (float)axis.GridLines.Major.Thickness)) {
                    foreach (double tick in Ticks(axis)) {
                        if (axis is PlotXAxis) {
                            float x = MapX(axis, data, tick);
                            g.DrawLine(pen, x, data.Top, x, data.Bottom);
                        } else {
                            float y = MapY(axis, box.Band, tick);
                            g.DrawLine(pen, data.Left, y, data.Right, y);
                        }
                    }
                }
            }
            PlotFillInside frame = view.View.FillInside;
            if (frame.Visible) {
                using (Pen pen = new Pen(DefaultGridLineColor)) {
                    if (frame.GridShowLeft) g.DrawLine(pen, data.Left, data.Top, data.Left, data.Bottom);
                    if (frame.GridShowRight) g.DrawLine(pen, data.Right, data.Top, data.Right, data.Bottom);
                    if (frame.GridShowTop) g.DrawLine(pen, data.Left, data.Top, data.Right, data.Top);
                    if (frame.GridShowBottom) g.DrawLine(pen, data.Left, data.Bottom, data.Right, data.Bottom);
                }
            }

            GraphicsState state = g.Save();
            foreach (PlotAnnotationLine line in Annotations.Where(a => a.Visible).OrderBy(a => a.Layer)) {
                AxisBox xBox = Find(view, XAxes[line.XAxisName]), yBox = Find(view, YAxes[line.YAxisName]);
                if (xBox != null && yBox != null) {
                    g.SetClip(Rectangle.Intersect(data, yBox.Band));
                    using (Pen pen = new Pen(line.Pen.Color, (float)line.Pen.Thickness)) {
                        g.DrawLine(pen, MapX(xBox.Axis, data, line.X), MapY(yBox.Axis, yBox.Band, line.Y),
                            MapX(xBox.Axis, data, line.X + line.Width), MapY(yBox.Axis, yBox.Band, line.Y + line.Height));
                    }
                }
            }
            foreach (PlotChannelTrace channel in Channels.Where(c => c.Visible).OrderBy(c => c.Layer)) {
                AxisBox xBox = Find(view, channel.XAxis), yBox = Find(view, channel.YAxis);
                if (xBox != null && yBox != null) {
                    g.SetClip(Rectangle.Intersect(data, yBox.Band));
                    DrawTrace(g, channel, xBox.Axis, yBox.Axis, data, yBox.Band);
                }
            }
            g.Restore(state);
            foreach (PlotDataCursorBase cursor in DataCursors.Where(c => c.Visible)) {
                DrawCursor(g, view, cursor);
            }
            foreach (AxisBox box in view.Axes) {
                DrawAxis(g, box, data);
            }
        }

        private static void DrawTrace(Graphics g, PlotChannelTrace channel, PlotAxis xAxis, PlotAxis yAxis, Rectangle data, Rectangle band)
        {
            PointF[] points = channel.PointsAround(Math.Min(xAxis.Min, xAxis.Max), Math.Max(xAxis.Min, xAxis.Max))
                .Select(p => new PointF(MapX(xAxis, data, p.X), MapY(yAxis, band, p.Y))).ToArray();
            using (Pen pen = new Pen(channel.Color, (float)channel.Trace.Thickness)) {
                if (points.Length > 1) {
                    g.DrawLines(pen, points);
                }
                if (channel.Markers.Visible || points.Length == 1) {
                    float size = Math.Max(2, channel.Markers.Size);
                    foreach (PointF point in points) {
                        g.DrawRectangle(pen, point.X - size / 2, point.Y - size / 2, size, size);
                    }
                }
            }
        }

        private void DrawAxis(Graphics g, AxisBox box, Rectangle data)
        {
            PlotAxis axis = box.Axis;
            Rectangle r = box.Box;
            bool horizontal = axis is PlotXAxis;
            using (Pen line = new Pen(axis.Color, (float)Math.Max(1, axis.ScaleDisplay.LineThickness)))
            using (Pen tick = new Pen(axis.ScaleDisplay.TickMajor.Color))
            using (Brush text = new SolidBrush(axis.ScaleDisplay.TickMajor.ForeColor))
            using (Brush title = new SolidBrush(axis.Title.ForeColor))
            using (StringFormat format = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center }) {
                if (horizontal) {
                    g.DrawLine(line, r.Left, r.Top, r.Right, r.Top);
                } else {
                    g.DrawLine(line, r.Right - 1, r.Top, r.Right - 1, r.Bottom);
                }
                foreach (double value in Ticks(axis)) {
                    string label = axis.TextFormatting.Format(value);
                    SizeF size = g.MeasureString(label, Font);
                    if (horizontal) {
                        float x = MapX(axis, data, value);
                        g.DrawLine(tick, x, r.Top, x, r.Top + TickLength);
                        g.DrawString(label, Font, text, new RectangleF(x - size.Width / 2, r.Top + TickLength, size.Width + 1, size.Height), format);
                    } else {
                        float y = MapY(axis, box.Band, value);
                        g.DrawLine(tick, r.Right - TickLength, y, r.Right, y);
                        g.DrawString(label, Font, text, r.Right - TickLength - 2 - size.Width, y - size.Height / 2);
                    }
                }
                if (axis.Title.Visible && axis.TitleText.Length > 0) {
                    SizeF size = g.MeasureString(axis.TitleText, axis.Title.Font);
                    if (horizontal) {
                        g.DrawString(axis.TitleText, axis.Title.Font, title, new RectangleF(r.Left, r.Bottom - size.Height - 1, r.Width, size.Height), format);
                    } else if (axis.Title.TextRotation == PlotAutoRotation.Local) {
                        g.DrawString(axis.TitleText, axis.Title.Font, title, new RectangleF(r.Left, r.Top, size.Width + 2, r.Height), format);
                    } else {
                        GraphicsState state = g.Save();
                        g.TranslateTransform(r.Left + size.Height / 2 + 1, r.Top + r.Height / 2f);
                        g.RotateTransform(-90);
                        g.DrawString(axis.TitleText, axis.Title.Font, title, new RectangleF(-r.Height / 2f, -size.Height / 2, r.Height, size.Height), format);
                        g.Restore(state);
                    }
                }
            }
        }

        private void DrawCursor(Graphics g, ViewBox view, PlotDataCursorBase cursor)
        {
            Rectangle data = view.Data;
            string hint;
            Rectangle band;
            bool second = false;
            PlotDataCursorChannel channelCursor = cursor as PlotDataCursorChannel;
            if (channelCursor != null) {
                PlotChannelTrace channel = channelCursor.Channel;
                AxisBox xBox = Find(view, channel?.XAxis), yBox = Find(view, channelCursor.YAxis ?? channel?.YAxis);
                if (channel == null || !channel.Visible || xBox == null || yBox == null) {
                    return;
                }
                band = yBox.Band;
                channelCursor.OnCustomizeHintText();
                second = channelCursor.TwoPointers && cursor.Pointer2.Visible;
                hint = HintText(channelCursor, channel, xBox.Axis, yBox.Axis);
            } else {
                AxisBox xBox = view.Axes.FirstOrDefault(b => b.Axis is PlotXAxis), yBox = view.Axes.FirstOrDefault(b => b.Axis is PlotYAxis);
                if (xBox == null || yBox == null) {
                    return;
                }
                band = yBox.Band;
                hint = xBox.Axis.TextFormatting.Format(xBox.Axis.Min + cursor.Pointer1.Position * xBox.Axis.Span) + ", "
                    + yBox.Axis.TextFormatting.Format(yBox.Axis.Min + cursor.Pointer2.Position * yBox.Axis.Span);
            }
            float x1 = data.Left + (float)(cursor.Pointer1.Position * data.Width);
            float hintY = band.Top + (float)(cursor.Hint.Position * band.Height);
            using (Pen pen = new Pen(cursor.Color, (float)Math.Max(1, cursor.Line.Thickness))) {
                g.DrawLine(pen, x1, band.Top, x1, band.Bottom);
                _cursorHits.Add(new CursorHit { Cursor = cursor, View = view, Line = new RectangleF(x1 - 4, band.Top, 8, band.Height) });
                if (channelCursor == null) {
                    float y = band.Bottom - (float)(cursor.Pointer2.Position * band.Height);
                    g.DrawLine(pen, data.Left, y, data.Right, y);
                    _cursorHits.Add(new CursorHit { Cursor = cursor, View = view, Second = true, Line = new RectangleF(data.Left, y - 4, data.Width, 8) });
                } else if (second) {
                    float x2 = data.Left + (float)(cursor.Pointer2.Position * data.Width);
                    g.DrawLine(pen, x2, band.Top, x2, band.Bottom);
                    _cursorHits.Add(new CursorHit { Cursor = cursor, View = view, Second = true, Line = new RectangleF(x2 - 4, band.Top, 8, band.Height) });
                    if (channelCursor.Window.Visible) {
                        using (Pen window = new Pen(channelCursor.Window.Line.Color, (float)channelCursor.Window.Line.Thickness)) {
                            g.DrawLine(window, x1, hintY, x2, hintY);
                        }
                    }
                }
            }
            if (hint.Length > 0) {
                SizeF size = g.MeasureString(hint, Font);
                RectangleF box = new RectangleF(x1 + 4, hintY, size.Width + 4, size.Height + 2);
                g.FillRectangle(SystemBrushes.Info, box);
                using (Pen border = new Pen(channelCursor == null ? cursor.Hint.Fill.Pen.Color : cursor.Color)) {
                    g.DrawRectangle(border, box.X, box.Y, box.Width, box.Height);
                }
                g.DrawString(hint, Font, SystemBrushes.InfoText, box.X + 2, box.Y + 1);
            }
        }

        /// <summary>The hint: the point nearest each pointer, as XY, X or Y, or the pointers' difference for the two-pointer styles.</summary>
        private static string HintText(PlotDataCursorChannel cursor, PlotChannelTrace channel, PlotAxis xAxis, PlotAxis yAxis)
        {
            double x1 = xAxis.Min + cursor.Pointer1.Position * xAxis.Span, x2 = xAxis.Min + cursor.Pointer2.Position * xAxis.Span;
            int i1 = channel.CalculateXValueNearestIndex(x1), i2 = channel.CalculateXValueNearestIndex(x2);
            if (i1 < 0) {
                return "";
            }
            PlotDataPoint p1 = channel[i1], p2 = channel[i2];
            if (cursor.SnapToPoint) {
                x1 = p1.X;
                x2 = p2.X;
            }
            switch (cursor.Style) {
            case PlotDataCursorMultipleStyle.ValuesXY:
                return xAxis.TextFormatting.Format(x1) + ", " + yAxis.TextFormatting.Format(p1.Y);
            case PlotDataCursorMultipleStyle.ValuesX:
                return xAxis.TextFormatting.Format(x1);
            case PlotDataCursorMultipleStyle.Period:
                return "\u0394X " + xAxis.TextFormatting.Format(x2 - x1);
            case PlotDataCursorMultipleStyle.PeakPeak:
                return "\u0394Y " + yAxis.TextFormatting.Format(p2.Y - p1.Y);
            case PlotDataCursorMultipleStyle.Frequency:
                return "1/\u0394X " + (1 / (x2 - x1)).ToString("G4");
            case PlotDataCursorMultipleStyle.InverseDeltaY:
                return "1/\u0394Y " + (1 / (p2.Y - p1.Y)).ToString("G4");
            default:
                return yAxis.TextFormatting.Format(p1.Y);
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            _dragCursor = _cursorHits.LastOrDefault(h => h.Line.Contains(e.Location));
            if (_dragCursor != null) {
                _dragCursor.Cursor.OnMouse(e);
                if (e.Button != MouseButtons.Left) {
                    _dragCursor = null;
                }
                return;
            }
            foreach (ViewBox view in _layout) {
                AxisBox box = view.Axes.FirstOrDefault(b => b.Box.Contains(e.Location));
                if (box != null) {
                    ClearSubFocus();
                    box.Axis.Focused = true;
                    (box.Axis as PlotYAxis)?.OnClick(e);
                    if (e.Button == MouseButtons.Left && box.Axis.Enabled) {
                        StartDrag(e.Location, new[] { box }, true);
                    }
                    return;
                }
                if (view.Data.Contains(e.Location)) {
                    ClearSubFocus();
                    if (e.Button != MouseButtons.Left) {
                        return;
                    }
                    if (ToolBarAdapter.DataViewMouseMode == PlotDataViewMouseMode.ZoomBox) {
                        _zoomView = view;
                        _dragStart = e.Location;
                        _zoomBox = new Rectangle(e.Location, Size.Empty);
                    } else if (ToolBarAdapter.DataViewMouseMode == PlotDataViewMouseMode.PanAndZoom) {
                        bool yToo = view.View.AxesControlMouseStyle == PlotDataViewAxesControlStyle.MouseBoth;
                        StartDrag(e.Location, view.Axes.Where(b => b.Axis.Enabled && (b.Axis is PlotXAxis || (yToo && b.Band.Contains(e.Location)))), false);
                    }
                    return;
                }
            }
        }

        private void StartDrag(Point start, IEnumerable<AxisBox> boxes, bool onAxis)
        {
            _dragStart = start;
            _dragAxis = onAxis;
            _dragRanges = boxes.Select(b => new DragRange {
                Axis = b.Axis, Min = b.Axis.Min, Span = b.Axis.Span,
                Horizontal = b.Axis is PlotXAxis, Length = b.Axis is PlotXAxis ? b.Band.Width : b.Band.Height
            }).ToList();
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (_dragCursor != null) {
                Rectangle data = _dragCursor.View.Data;
                bool vertical = _dragCursor.Second && !(_dragCursor.Cursor is PlotDataCursorChannel);
                double position = (double)(e.X - data.Left) / data.Width;
                if (vertical) {
                    Rectangle band = _dragCursor.View.Axes.First(b => b.Axis is PlotYAxis).Band;
                    position = (double)(band.Bottom - e.Y) / band.Height;
                }
                position = Math.Max(0, Math.Min(1, position));
                (_dragCursor.Second ? _dragCursor.Cursor.Pointer2 : _dragCursor.Cursor.Pointer1).Position = position;
                Invalidate();
            } else if (_dragRanges != null) {
                foreach (DragRange range in _dragRanges) {
                    int moved = range.Horizontal ? e.X - _dragStart.X : _dragStart.Y - e.Y;
                    if (_dragAxis && ToolBarAdapter.ZoomAxes) {
                        range.Axis.Span = range.Span * Math.Pow(2, -moved / 100.0);
                        range.Axis.Min = range.Min + (range.Span - range.Axis.Span) / 2;
                    } else {
                        range.Axis.Min = range.Min - (double)moved / Math.Max(1, range.Length) * range.Span;
                    }
                }
                Invalidate();
            } else if (_zoomView != null) {
                _zoomBox = Rectangle.FromLTRB(Math.Min(_dragStart.X, e.X), Math.Min(_dragStart.Y, e.Y), Math.Max(_dragStart.X, e.X), Math.Max(_dragStart.Y, e.Y));
                Invalidate();
            }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (_zoomView != null && _zoomBox.Width > 4 && _zoomBox.Height > 4) {
                foreach (AxisBox box in _zoomView.Axes) {
                    PlotAxis axis = box.Axis;
                    if (axis is PlotXAxis) {
                        double min = axis.Min + (double)(_zoomBox.Left - box.Band.Left) / box.Band.Width * axis.Span;
                        axis.Span = (double)_zoomBox.Width / box.Band.Width * axis.Span;
                        axis.Min = min;
                    } else if (box.Band.IntersectsWith(_zoomBox)) {
                        double min = axis.Min + (double)(box.Band.Bottom - _zoomBox.Bottom) / box.Band.Height * axis.Span;
                        axis.Span = (double)_zoomBox.Height / box.Band.Height * axis.Span;
                        axis.Min = min;
                    }
                }
            }
            _zoomView = null;
            _dragCursor = null;
            _dragRanges = null;
            Invalidate();
        }
    }
}
