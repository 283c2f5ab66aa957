// Stand-in for the object collections of the commercial Iocomp plotting control
// (Plot.Channels, XAxes, YAxes, DataCursors, Annotations, DataViews, Labels, Legends).
// Indexed by position or by name (null when no object has the name); enumeration walks a copy,
// so points may be added from another thread while the UI changes the objects.
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Iocomp.Instrumentation.Plotting;

namespace Iocomp.Classes
{
    public class PlotObjectCollection<T> : IEnumerable<T> where T : PlotObject
    {
        private readonly List<T> _items = new List<T>();
        private readonly Plot _plot;

        internal PlotObjectCollection(Plot plot) { _plot = plot; }

        public int Count { get { lock (_items) { return _items.Count; } } }

        public T this[int index] { get { lock (_items) { return _items[index]; } } }

        public T this[string name] { get { lock (_items) { return _items.FirstOrDefault(item => item.Name == name); } } }

        public void Add(T item)
        {
            lock (_items) {
                _items.Add(item);
            }
            item.Plot = _plot;
            _plot.MarkDirty();
        }

        public void Remove(T item)
        {
            bool removed;
            lock (_items) {
                removed = item != null && _items.Remove(item);
            }
            if (removed) {
                item.Plot = null;
                _plot.MarkDirty();
            }
        }

        public void Clear()
        {
            foreach (T item in this) {
                Remove(item);
            }
        }

        public IEnumerator<T> GetEnumerator()
        {
            lock (_items) {
                return _items.ToList().GetEnumerator();
            }
        }

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class PlotChannelCollection : PlotObjectCollection<PlotChannelTrace>
    {
        internal PlotChannelCollection(Plot plot) : base(plot) { }

        /// <summary>The trace channel at index.</summary>
        public PlotChannelTrace Trace(int index) => this[index];
    }
}
