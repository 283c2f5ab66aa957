// Stand-in for the trace channel of the commercial Iocomp plotting control
// (Iocomp.Classes.PlotChannelTrace): keeps a channel's points in a ring buffer and answers
// last value, minimum, maximum and nearest index from them. Points may come from another thread.
using System;
using System.Collections.Generic;
using System.Drawing;
using Iocomp.Instrumentation.Plotting;

namespace Iocomp.Classes
{
    public struct PlotDataPoint
    {
        public PlotDataPoint(double x, double y)
        {
            X = x;
            Y = y;
        }

        public double X { get; }

        public double Y { get; }
    }

    public class PlotChannelTrace : PlotObject
    {
        private readonly object _lock = new object();
        private double[] _x = new double[64];
        private double[] _y = new double[64];
        private int _start, _count;
        private double _xMax, _yMin, _yMax, _yLast;
        private bool _extremesStale;

        public Color Color { get; set; } = Color.Red;

        /// <summary>Traces of higher layers are drawn over lower ones.</summary>
        public int Layer { get; set; }

        /// <summary>Most points kept; the oldest go first. 0 keeps all.</summary>
        public int RingBufferCount { get; set; }

        public PlotTrace Trace { get; } = new PlotTrace();

        public PlotMarkers Markers { get; } = new PlotMarkers();

        /// <summary>Axis names; an empty or unknown name means the Plot's first axis.</summary>
        public string XAxisName { get; set; } = "";

        public string YAxisName { get; set; } = "";

        public PlotXAxis XAxis => Plot == null ? null : Plot.XAxes[XAxisName] ?? (Plot.XAxes.Count > 0 ? Plot.XAxes[0] : null);

        public PlotYAxis YAxis => Plot == null ? null : Plot.YAxes[YAxisName] ?? (Plot.YAxes.Count > 0 ? Plot.YAxes[0] : null);

        public int Count { get { lock (_lock) { return _count; } } }

        /// <summary>Point i, 0 being the oldest kept.</summary>
        public PlotDataPoint this[int index] {
            get {
                lock (_lock) {
                    if (index < 0 || index >= _count) {
                        throw new ArgumentOutOfRangeException(nameof(index));
                    }
                    int i = (_start + index) % _x.Length;
                    return new PlotDataPoint(_x[i], _y[i]);
                }
            }
        }

        /// <summary>Largest X held; an empty channel has no bound yet and gives double.MaxValue.</summary>
        public double XMax { get { lock (_lock) { return _count == 0 ? double.MaxValue : Extremes()[0]; } } }

        /// <summary>Last Y added; 0 while empty, as are YMin and YMax.</summary>
        public double YLast { get { lock (_lock) { return _count == 0 ? 0 : _yLast; } } }

        public double YMin { get { lock (_lock) { return _count == 0 ? 0 : Extremes()[1]; } } }

        public double YMax { get { lock (_lock) { return _count == 0 ? 0 : Extremes()[2]; } } }

        public void AddXY(double x, double y)
        {
            lock (_lock) {
                while (RingBufferCount > 0 && _count >= RingBufferCount) {
                    double oldX = _x[_start], oldY = _y[_start];
                    _extremesStale |= oldX == _xMax || oldY == _yMin || oldY == _yMax;
                    _start = (_start + 1) % _x.Length;
                    _count--;
                }
                if (_count == _x.Length) {
                    Grow();
                }
                int i = (_start + _count) % _x.Length;
                _x[i] = x;
                _y[i] = y;
                _yLast = y;
                if (_count++ == 0) {
                    _xMax = x;
                    _yMin = _yMax = y;
                    _extremesStale = false;
                } else {
                    _xMax = Math.Max(_xMax, x);
                    _yMin = Math.Min(_yMin, y);
                    _yMax = Math.Max(_yMax, y);
                }
            }
            Plot?.OnPointAdded(this, x, y);
        }

        /// <summary>A date goes in as an OLE date, in days.</summary>
        public void AddXY(DateTime x, double y) => AddXY(x.ToOADate(), y);

        public void Clear()
        {
            lock (_lock) {
                _start = _count = 0;
            }
            Plot?.MarkDirty();
        }

        /// <summary>
        /// Index of the point whose X is nearest to x (the earlier one on a tie), or -1 when empty.
        /// X values are taken to rise, as times do.
        /// </summary>
        public int CalculateXValueNearestIndex(double x)
        {
            lock (_lock) {
                if (_count == 0) {
                    return -1;
                }
                int index = FirstIndexAtOrAbove(x);
                if (index == _count) {
                    return _count - 1;
                }
                if (index > 0 && x - XAt(index - 1) <= XAt(index) - x) {
                    return index - 1;
                }
                return index;
            }
        }

        /// <summary>The points from just before min to just after max, for drawing.</summary>
        internal List<PlotDataPoint> PointsAround(double min, double max)
        {
            List<PlotDataPoint> points = new List<PlotDataPoint>();
            lock (_lock) {
                int first = Math.Max(0, FirstIndexAtOrAbove(min) - 1);
                for (int index = first; index < _count; index++) {
                    int i = (_start + index) % _x.Length;
                    points.Add(new PlotDataPoint(_x[i], _y[i]));
                    if (_x[i] > max) {
                        break;
                    }
                }
            }
            return points;
        }

        private double XAt(int index) => _x[(_start + index) % _x.Length];

        private int FirstIndexAtOrAbove(double x)
        {
            int low = 0, high = _count;
            while (low < high) {
                int middle = (low + high) / 2;
                if (XAt(middle) < x) {
                    low = middle + 1;
                } else {
                    high = middle;
                }
            }
            return low;
        }

        private double[] Extremes()
        {
            if (_extremesStale) {
                _xMax = double.MinValue;
                _yMin = double.MaxValue;
                _yMax = double.MinValue;
                for (int index = 0; index < _count; index++) {
                    int i = (_start + index) % _x.Length;
                    _xMax = Math.Max(_xMax, _x[i]);
                    _yMin = Math.Min(_yMin, _y[i]);
                    _yMax = Math.Max(_yMax, _y[i]);
                }
                _extremesStale = false;
            }
            return new[] { _xMax, _yMin, _yMax };
        }

        private void Grow()
        {
            int size = _x.Length * 2;
            if (RingBufferCount > 0) {
                size = Math.Min(size, Math.Max(RingBufferCount, _x.Length + 1));
            }
            double[] x = new double[size], y = new double[size];
            for (int index = 0; index < _count; index++) {
                int i = (_start + index) % _x.Length;
                x[index] = _x[i];
                y[index] = _y[i];
            }
            _x = x;
            _y = y;
            _start = 0;
        }
    }
}
