/*
 * Drives the header and list view controls through their protected handlers, reached via small
 * subclasses. One test checks which section a click hits and how dragging a divider resizes a
 * section within its limits. The other docks the view on a shown form, switches the time mode,
 * adds a line and samples the drawn bitmap for text pixels below the header.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using JALVAVEL.Windows;
using ViewList;
using Xunit;

public class ViewListControlTests
{
    private class TestHeader : Header
    {
        /// <summary>
        /// One call sends left-button down, move and up at y 5, giving a click when x equals
        /// releaseX and a drag otherwise.
        /// </summary>
        public void Press(int x, int releaseX)
        {
            OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, x, 5, 0));
            OnMouseMove(new MouseEventArgs(MouseButtons.Left, 1, releaseX, 5, 0));
            OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, releaseX, 5, 0));
        }
    }

    private class TestView : ViewListControl
    {
        /// <summary>
        /// Calls the protected time-mode handler directly.
        /// </summary>
        public void SwitchTime() { DeltaTimeEh(this, EventArgs.Empty); }
    }

    [Fact]
    public void HeaderClicksSectionsAndResizesThemAtTheDivider()
    {
        TestHeader header = new TestHeader();
        HeaderSection id = new HeaderSection { Text = "ID", Width = 50, MinWidth = 30, MaxWidth = 80, SortMark = HeaderSectionSortMarks.None };
        header.Sections.Add(id);
        header.Sections.Add(new HeaderSection { Text = "Data", Width = 100 });
        HeaderSection clicked = null;
        header.SectionClick += (sender, ea) => clicked = ea.Item;

        // ID spans x 0 to 50, so x 60 is in Data; Clickable is still off, so no event is expected.
        header.Press(60, 60);
        Assert.Null(clicked);
        header.Clickable = true;
        header.Press(60, 60);
        Assert.Equal("Data", clicked.Text);
        // A press in ID released over Data must not report ID, so clicked still names Data.
        header.Press(10, 100);
        Assert.Equal("Data", clicked.Text);

        // x 50 is the ID divider; a drag to 200 would give 200 but MaxWidth clamps it to 80.
        header.Press(50, 200);
        Assert.Equal(80, id.Width);
        // The divider now sits at 80; dragging to 0 clamps at MinWidth 30.
        header.Press(80, 0);
        Assert.Equal(30, id.Width);
        Assert.Equal(HeaderSectionSortMarks.Non, id.SortMark);
    }

    [Fact]
    public void ViewDrawsItsRowsUnderTheHeaderOnAForm()
    {
        using (Form form = new Form())
        {
            TestView view = new TestView { Dock = DockStyle.Fill };
            view.ColumnHeaders.Sections.Add(new HeaderSection { Text = "Time", Width = 200 });
            // Showing the form creates the control handles and gives the docked view its size
            // before drawing.
            form.ClientSize = new Size(300, 200);
            form.Controls.Add(view);
            form.Show();
            int timeModeChanges = 0;
            view.TimeModeChanged += (sender, e) => timeModeChanges++;
            view.SwitchTime();
            // After one switch, the only column, Time, is expected to carry this text.
            Assert.Equal(0, view.FindColumnByText("\u0394t"));
            Assert.Equal(1, timeModeChanges);

            // Wide glyphs leave plenty of dark pixels in the first row.
            view.AddLine(1, "WWWWWWWW", 1);
            using (Bitmap bitmap = new Bitmap(view.Width, view.Height))
            {
                view.DrawToBitmap(bitmap, new Rectangle(Point.Empty, view.Size));
                int dark = 0;
                // Scans 100 columns by 15 rows right under the header; more than 20 dark pixels
                // means the row text was drawn.
                for (int x = 0; x < 100; x++)
                {
                    for (int y = view.ColumnHeaders.Bottom; y < view.ColumnHeaders.Bottom + 15; y++)
                    {
                        dark += bitmap.GetPixel(x, y).GetBrightness() < 0.5 ? 1 : 0;
                    }
                }
                Assert.True(dark > 20);
            }
            Assert.Equal(1, view.GetItemAtPoint(new Point(5, view.ColumnHeaders.Bottom + 20)));
        }
    }
}
