using System;
using System.Collections.Generic;
using CANLib;
using ListViewControl;

namespace ViewList
{
    /// <summary>
    /// The rows behind a ViewListControl, in two forms filled together by AddLine:
    /// the scroll view, every line in arrival order up to MaxSize (the oldest dropped first), and
    /// the fixed view, one line per key in key order, replaced when its key comes again.
    /// Callers lock the buffer while they read or change it.
    /// </summary>
    public class ViewListBuffer
    {
        private struct Row
        {
            public object Data;
            public int Count;
        }

        private List<Row> _rows = new List<Row>();
        // Once the scroll rows reach MaxSize they form a ring, and the oldest sits here.
        private int _oldestRow;
        private uint _maxSize = 100000;

        private SortedList<IComparable, object> _fixedViewList = new SortedList<IComparable, object>();
        private SortedList<IComparable, CDeltaTime> _deltaTimeList = new SortedList<IComparable, CDeltaTime>();
        private SortedList<IComparable, IComparable> _sortedColumnList = new SortedList<IComparable, IComparable>();
        private List<uint> _highlightedList = new List<uint>();

        /// <summary>
        /// Set whenever the rows change, so the view knows to redraw; the view clears it.
        /// </summary>
        public bool NewMessage { get; set; }

        /// <summary>
        /// Rows the fixed view drew in its last paint, counting the signal rows of expanded lines.
        /// </summary>
        public int TotalRowCount { get; set; }

        /// <summary>
        /// The largest number of scroll-view rows kept.
        /// </summary>
        public uint MaxSize
        {
            get { return _maxSize; }
            set
            {
                List<Row> rows = new List<Row>();
                int keep = (int)Math.Min((uint)RowCount, Math.Max(value, 1u));
                for (int i = RowCount - keep; i < RowCount; i++)
                {
                    rows.Add(RowAt(i));
                }
                _rows = rows;
                _oldestRow = 0;
                _maxSize = Math.Max(value, 1u);
            }
        }

        /// <summary>
        /// Number of scroll-view rows.
        /// </summary>
        public int RowCount
        {
            get { return _rows.Count; }
        }

        public int FixedViewListCount
        {
            get { return _fixedViewList.Count; }
        }

        /// <summary>
        /// The fixed-view lines by key. A key keeps the object it was first added with.
        /// </summary>
        public SortedList<IComparable, object> FixedViewList
        {
            get { return _fixedViewList; }
        }

        /// <summary>
        /// Per fixed-view key, the time between its last two CanMessageData lines.
        /// </summary>
        public SortedList<IComparable, CDeltaTime> DeltaTimeList
        {
            get { return _deltaTimeList; }
        }

        /// <summary>
        /// Sort key to fixed-view key. While it holds keys, the fixed view shows its lines in the
        /// order of the sort keys instead of the fixed-view keys.
        /// </summary>
        public SortedList<IComparable, IComparable> SortedColumnList
        {
            get { return _sortedColumnList; }
        }

        /// <summary>
        /// 29-bit identifiers of the highlighted frames.
        /// </summary>
        public List<uint> HighlightedList
        {
            get { return _highlightedList; }
            set { _highlightedList = value; }
        }

        public void AddLine(IComparable key, object data, int count)
        {
            Row row = new Row();
            row.Data = data;
            row.Count = count;
            if (_rows.Count < _maxSize)
            {
                _rows.Add(row);
            }
            else
            {
                _rows[_oldestRow] = row;
                _oldestRow = (_oldestRow + 1) % _rows.Count;
            }

            int index = _fixedViewList.IndexOfKey(key);
            if (index < 0)
            {
                _fixedViewList.Add(key, data);
                _deltaTimeList[key] = new CDeltaTime(0);
            }
            else
            {
                CanMessageData previous = _fixedViewList.Values[index] as CanMessageData;
                CanMessageData current = data as CanMessageData;
                if (previous != null && current != null)
                {
                    _deltaTimeList[key] = new CDeltaTime(current.Time - previous.Time);
                }
                _fixedViewList[key] = data;
            }
            NewMessage = true;
        }

        public void AddToSortedColumnList(IComparable sortKey, IComparable fixedViewKey)
        {
            _sortedColumnList[sortKey] = fixedViewKey;
        }

        /// <summary>
        /// Empties the scroll view.
        /// </summary>
        public void ClearBuffer()
        {
            _rows.Clear();
            _oldestRow = 0;
            TotalRowCount = 0;
            NewMessage = true;
        }

        /// <summary>
        /// Empties the fixed view with its delta times, sort order and highlights.
        /// </summary>
        public void ClearFixedViewList()
        {
            _fixedViewList.Clear();
            _deltaTimeList.Clear();
            _sortedColumnList.Clear();
            _highlightedList.Clear();
            NewMessage = true;
        }

        /// <summary>
        /// The line at a row of the scroll view, or at a shown position of the fixed view; null
        /// past the last row.
        /// </summary>
        public object GetDataAt(int index, bool fixedView)
        {
            if (fixedView)
            {
                IComparable key = FixedKeyAt(index);
                return key == null ? null : GetFixedViewObject(key);
            }
            return index >= 0 && index < _rows.Count ? RowAt(index).Data : null;
        }

        /// <summary>
        /// The first row to draw for a scroll bar value, so that printLength rows fill the view
        /// where there are enough; -1 when there are no rows.
        /// </summary>
        public int GetFirstRow(int scrollValue, int printLength, bool fixedView)
        {
            int rows = fixedView ? _fixedViewList.Count : _rows.Count;
            if (rows == 0)
            {
                return -1;
            }
            return Math.Max(0, Math.Min(scrollValue, rows - printLength));
        }

        /// <summary>
        /// The row after index, or -1 after the last.
        /// </summary>
        public int GetNextRow(int index, bool fixedView)
        {
            int rows = fixedView ? _fixedViewList.Count : _rows.Count;
            return index + 1 < rows ? index + 1 : -1;
        }

        /// <summary>
        /// The fixed-view line at index in key order, or null.
        /// </summary>
        public object GetFixedViewListItemAt(int index)
        {
            return index >= 0 && index < _fixedViewList.Count ? _fixedViewList.Values[index] : null;
        }

        public object GetFixedViewObject(IComparable key)
        {
            object data;
            return _fixedViewList.TryGetValue(key, out data) ? data : null;
        }

        /// <summary>
        /// The fixed-view key shown at a position.
        /// </summary>
        public IComparable GetKeyFromSpecificLocation(int index)
        {
            IComparable key = FixedKeyAt(index);
            if (key == null)
            {
                throw new ListViewException("No fixed view line at " + index);
            }
            return key;
        }

        /// <summary>
        /// The count a scroll-view row was added with.
        /// </summary>
        public int GetMessageCount(int index)
        {
            if (index < 0 || index >= _rows.Count)
            {
                throw new ListViewException("No row at " + index);
            }
            return RowAt(index).Count;
        }

        /// <summary>
        /// The key object the fixed view holds for a key equal to the one given, or null.
        /// </summary>
        public IComparable GetMessageKeyInFixedViewList(IComparable key)
        {
            int index = _fixedViewList.IndexOfKey(key);
            return index < 0 ? null : _fixedViewList.Keys[index];
        }

        /// <summary>
        /// The fixed-view frame whose rows, as SetCANMessageLocation stored them, take in the row
        /// given; an empty frame that the view does not hold when none does.
        /// </summary>
        public CanMessageData GetCANMessageFromFixedView(int row)
        {
            foreach (object data in _fixedViewList.Values)
            {
                CanMessageData message = data as CanMessageData;
                if (message != null && message.Upper <= row && row <= message.Lower)
                {
                    return message;
                }
            }
            return new CanMessageData();
        }

        /// <summary>
        /// Stores the first (upper) and last (lower) row a frame was drawn on.
        /// </summary>
        public void SetCANMessageLocation(CanMessageData message, int upper, int lower)
        {
            message.Upper = upper;
            message.Lower = lower;
        }

        /// <summary>
        /// Expands a collapsed fixed-view frame and collapses an expanded one.
        /// </summary>
        public void SetCollapsedOrExpanded(CanMessageData message)
        {
            if (_fixedViewList.ContainsValue(message))
            {
                message.isExpanded = !message.isExpanded;
            }
        }

        /// <summary>
        /// Adds a fixed-view frame's identifier to the highlighted ones, or removes it if there.
        /// </summary>
        public void SetHighlightedOrNot(CanMessageData message)
        {
            if (!_fixedViewList.ContainsValue(message))
            {
                return;
            }
            if (!_highlightedList.Remove(message.CanId_29bit))
            {
                _highlightedList.Add(message.CanId_29bit);
            }
        }

        private Row RowAt(int index)
        {
            return _rows[(_oldestRow + index) % _rows.Count];
        }

        private IComparable FixedKeyAt(int index)
        {
            IList<IComparable> keys = _sortedColumnList.Count > 0 ? _sortedColumnList.Values : _fixedViewList.Keys;
            return index >= 0 && index < keys.Count ? keys[index] : null;
        }
    }
}
