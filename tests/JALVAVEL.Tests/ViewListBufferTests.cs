/*
 * Exercises the view list buffer in its two modes: a scrolling trace where rows are appended and
 * trimmed to MaxSize, and a fixed view where each key holds one line that later frames replace.
 * Each test feeds the buffer through AddLine, then traces exact positions through row navigation,
 * data lookups, sort keys and the row ranges used for expanding and highlighting.
 */
using System;
using CANLib;
using ListViewControl;
using ViewList;
using Xunit;

public class ViewListBufferTests
{
    // A key like the trace view's: ordered by Id, with a count that the view keeps on the stored key.
    private class Key : IComparable
    {
        public int Id;
        public int Count = 1;
        public Key(int id) { Id = id; }
        /// <summary>
        /// The cast means only Key instances may be compared; since Equals and GetHashCode are not
        /// overridden, a fresh Key finds a stored one only where the buffer matches keys by
        /// CompareTo.
        /// </summary>
        public int CompareTo(object obj) { return Id.CompareTo(((Key)obj).Id); }
    }

    private static CanMessageData Frame(uint id, double time)
    {
        CanMessageData frame = new CanMessageData();
        frame.CanId_32bit = id;
        frame.Time = time;
        return frame;
    }

    [Fact]
    public void ScrollViewKeepsTheNewestRowsUpToMaxSize()
    {
        ViewListBuffer buffer = new ViewListBuffer();
        // Before any line is added, the first row is -1.
        Assert.Equal(-1, buffer.GetFirstRow(0, 3, false));
        buffer.MaxSize = 4;
        for (int i = 0; i < 6; i++)
        {
            // Keys alternate 0 and 1 and row i carries count i+1, so with MaxSize 4 the six adds
            // leave row2 to row5 with counts 3 to 6.
            buffer.AddLine(new Key(i % 2), "row" + i, i + 1);
        }

        Assert.Equal(4, buffer.RowCount);
        Assert.Equal("row2", buffer.GetDataAt(0, false));
        Assert.Equal(6, buffer.GetMessageCount(3));
        // A scroll value past the end still fills the view with the last rows.
        Assert.Equal(1, buffer.GetFirstRow(10, 3, false));
        Assert.Equal(3, buffer.GetNextRow(2, false));
        // Row 3 is the last row, so there is no next row.
        Assert.Equal(-1, buffer.GetNextRow(3, false));
        // Past the end, GetDataAt gives null while GetMessageCount throws.
        Assert.Null(buffer.GetDataAt(4, false));
        Assert.Throws<ListViewException>(() => buffer.GetMessageCount(4));

        // Shrinking keeps the newest two rows, row4 and row5.
        buffer.MaxSize = 2;
        Assert.Equal("row4", buffer.GetDataAt(0, false));
        buffer.ClearBuffer();
        Assert.Equal(0, buffer.RowCount);
        // ClearBuffer empties only the scroll rows; the fixed view still holds keys 0 and 1.
        Assert.Equal(2, buffer.FixedViewListCount);
    }

    [Fact]
    public void FixedViewReplacesALineUnderItsKeyAndMeasuresDeltaTime()
    {
        ViewListBuffer buffer = new ViewListBuffer();
        Key first = new Key(0x200);
        buffer.AddLine(first, Frame(0x200, 1.0), 1);
        buffer.AddLine(new Key(0x100), Frame(0x100, 1.5), 1);
        CanMessageData latest = Frame(0x200, 1.25);
        // This replaces the data under 0x200, and the expected delta is 1.25 - 1.0 = 0.25; 0x100,
        // seen once, gets 0.
        buffer.AddLine(new Key(0x200), latest, 2);

        Assert.Equal(2, buffer.FixedViewListCount);
        // The stored key stays the first Key instance; the later Key only finds it by comparison.
        Assert.Same(first, buffer.GetMessageKeyInFixedViewList(new Key(0x200)));
        Assert.Same(latest, buffer.GetFixedViewObject(new Key(0x200)));
        Assert.Equal(0.25, buffer.DeltaTimeList[first].DeltaTime, 6);
        Assert.Equal(0.0, buffer.DeltaTimeList[new Key(0x100)].DeltaTime);
        // Lines stand in key order, unless sort keys give another.
        Assert.Equal(0x100u, ((CanMessageData)buffer.GetDataAt(0, true)).CanId_32bit);
        Assert.Null(buffer.GetDataAt(2, true));
        // Sort keys 1 and 2 put the 0x200 line before 0x100, so row 0 becomes the latest 0x200
        // frame.
        buffer.AddToSortedColumnList(new Key(1), first);
        buffer.AddToSortedColumnList(new Key(2), buffer.GetMessageKeyInFixedViewList(new Key(0x100)));
        Assert.Same(latest, buffer.GetDataAt(0, true));
        Assert.Same(first, buffer.GetKeyFromSpecificLocation(0));
        // GetFixedViewListItemAt still reads in key order, not sort order.
        Assert.Equal(0x100u, ((CanMessageData)buffer.GetFixedViewListItemAt(0)).CanId_32bit);
        // Only two lines exist, so location 2 is out of range.
        Assert.Throws<ListViewException>(() => buffer.GetKeyFromSpecificLocation(2));
    }

    [Fact]
    public void RowsFindTheirFrameForExpandingAndHighlighting()
    {
        ViewListBuffer buffer = new ViewListBuffer();
        CanMessageData a = Frame(0x80000123, 0), b = Frame(0x124, 0);
        buffer.AddLine(new Key(1), a, 1);
        buffer.AddLine(new Key(2), b, 1);
        // Frame a owns rows 0 to 3 and b row 4; row 5 belongs to neither.
        buffer.SetCANMessageLocation(a, 0, 3);
        buffer.SetCANMessageLocation(b, 4, 4);

        Assert.Same(a, buffer.GetCANMessageFromFixedView(2));
        Assert.Same(b, buffer.GetCANMessageFromFixedView(4));
        // For a row no frame owns, a frame object is still expected, and toggling it leaves
        // isExpanded false.
        CanMessageData none = buffer.GetCANMessageFromFixedView(5);
        buffer.SetCollapsedOrExpanded(a);
        buffer.SetCollapsedOrExpanded(none);
        Assert.True(a.isExpanded);
        Assert.False(none.isExpanded);

        // Highlighting toggles: b twice ends unhighlighted, none adds nothing, and a is listed as
        // 0x123 though its id was set as 0x80000123.
        buffer.SetHighlightedOrNot(a);
        buffer.SetHighlightedOrNot(b);
        buffer.SetHighlightedOrNot(b);
        buffer.SetHighlightedOrNot(none);
        Assert.Equal(new uint[] { 0x123 }, buffer.HighlightedList);
        // Clearing the fixed view also clears the highlights and leaves no first row.
        buffer.ClearFixedViewList();
        Assert.Empty(buffer.HighlightedList);
        Assert.Equal(-1, buffer.GetFirstRow(0, 1, true));
    }
}
