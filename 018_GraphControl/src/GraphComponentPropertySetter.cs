/*
 * Applies the plot library's settings to each part of a PlotControl graph (data view, X and Y
 * axes, channel trace, data cursor and annotation line), with different values for the Single and
 * Multi view states. Y axis and channel settings also read colour, range, unit and buffer size
 * from a DBCSignal. SetDataCursorProperties copies the Y axis colour and
 * SetAnnotationLineProperties reads the Y axis minimum, so both need SetYAxisProperties to have
 * run first. UpdateDecimalsOnAxis chooses X label precision from the current span.
 */
using CanCommon;
using Iocomp.Classes;
using Iocomp.Types;
using System.Drawing;

namespace GraphControl
{
    public static class GraphComponentPropertySetter
    {
        #region constants

        public static int DEFAULT_X_AXIS_SPAN = 30;
        /// <summary>
        /// These are public mutable statics: a change here alters the thickness of the X and Y grid
        /// lines and of the Multi view annotation line.
        /// </summary>
        public static int GRIDLINE_THICKNESS = 1;
        public static int TRACELINE_THICKNESS = 3;
        public static int MULTI_VIEW_SCROLL_SIZE = 4;

        #endregion

        /// <summary>
        /// Values start at 1, so a default (0) GridlineVisibility matches no case in
        /// SetSingleViewYAxisGridlines and leaves the grid as it was.
        /// </summary>
        public enum GridlineVisibility
        {
            Default = 1,
            Hidden
        }

        #region DataView properties
        /// <summary>
        /// Keyboard and wheel axis control are always switched off, leaving only the mouse. In
        /// Single view the inner fill shows right and bottom grid borders. In Multi view only the
        /// bottom border remains, and that marks each stacked view's edge.
        /// </summary>
        public static void SetDataViewProperties(PlotDataView dataView, PlotControl.ViewState viewState)
        {
            // this property is set after loading a new graph to make sure the original graph doesn't pan.
            dataView.AxesControlKeyboardStyle = PlotDataViewAxesControlStyle.None;
            dataView.AxesControlWheelStyle = PlotDataViewAxesControlStyle.None;
            dataView.AxesControlMouseStyle = PlotDataViewAxesControlStyle.MouseBoth;
            switch (viewState)
            {
                case PlotControl.ViewState.Single:
                    dataView.FillInside.Visible = true;
                    dataView.FillInside.GridShowRight = true;
                    dataView.FillInside.GridShowBottom = true;
                    break;
                case PlotControl.ViewState.Multi:
                    dataView.AxesControlMouseStyle = PlotDataViewAxesControlStyle.MouseBoth;
                    dataView.FillInside.GridShowLeft = false;
                    dataView.FillInside.GridShowRight = false;
                    dataView.FillInside.GridShowTop = false;
                    dataView.FillInside.GridShowBottom = true;
                    break;
            }
        }

        #endregion
        #region YAxis properties

        /// <summary>
        /// The steps shared by both views run even when the signal is null. Only colour, scale
        /// range and title depend on a signal with a full name.
        /// </summary>
        public static void SetYAxisProperties(PlotYAxis yAxis, PlotControl.ViewState viewState, DBCSignal signal = null)
        {
            yAxis.Enabled = false;
            yAxis.DockMargin = 0;
            yAxis.Tracking.Enabled = false;
            yAxis.ContextMenuEnabled = false;
            yAxis.ScaleDisplay.TextWidthMinValue = 0.0;
            yAxis.ScaleDisplay.LineThickness = 2;
            yAxis.ScaleDisplay.TextRotation = TextRotation.Default;
            yAxis.ScaleDisplay.GeneratorStyle = ScaleGeneratorStyle.Fixed;
            yAxis.GridLines.Major.Thickness = GRIDLINE_THICKNESS;
            yAxis.Title.Font = new Font("Lucida Console", 11f, FontStyle.Regular, GraphicsUnit.Point, 0);

            switch (viewState)
            {
                case PlotControl.ViewState.Single:
                    yAxis.DockMargin = 0;
                    yAxis.GridLines.Major.Visible = true;
                    yAxis.Title.TextRotation = PlotAutoRotation.Custom;
                    yAxis.Title.MarginSpacing = -0.8;
                    yAxis.Title.MarginOuter = 0.8;
                    // A null signal keeps the axis disabled (set above). Otherwise drag-zoom on
                    // the Y axis follows the signal's YAxisDragZoomEnabled flag.
                    yAxis.Enabled = signal?.YAxisDragZoomEnabled ?? yAxis.Enabled;
                    yAxis.GridLines.Color = Color.DarkGray;
                    yAxis.ScaleDisplay.GeneratorFixed.MajorCount = 23;
                    yAxis.ScaleDisplay.GeneratorFixed.MinorCount = 4;
                    yAxis.ScaleDisplay.GeneratorAuto.FixedMinMaxMajors = false;

                    break;
                case PlotControl.ViewState.Multi:
                    yAxis.Title.TextRotation = PlotAutoRotation.Local;
                    yAxis.Title.MarginSpacing = -1.5;
                    yAxis.Title.MarginOuter = 0;
                    yAxis.Title.TextLayout.AlignmentHorizontal.Style = StringAlignment.Center;
                    yAxis.GridLines.Minor.Visible = false;
                    yAxis.GridLines.Major.Visible = false;

                    // In case some trace lines are indistinguishable in the yAxis view, put more minors for more separation
                    yAxis.ScaleDisplay.GeneratorAuto.MinorCount = 3;
                    yAxis.ScaleDisplay.GeneratorFixed.MajorCount = 2;



                    // The auto-scale increment is set to the signal's maximum, which gives ticks
                    // at multiples of it. With a null signal the current increment is kept.
                    yAxis.ScaleDisplay.GeneratorAuto.DesiredIncrement = signal?.YAxisMaximumValue ?? yAxis.ScaleDisplay.GeneratorAuto.DesiredIncrement;
                    yAxis.ScaleDisplay.GeneratorAuto.FixedMinMaxMajors = true;

                    break;
            }
            if (signal == null || signal.SignalFullName == null)
            {
                return;
            }
            yAxis.Color = signal.SignalColor;
            yAxis.ScaleRange.Min = signal.YAxisMinimumValue;
            // Span is max minus min. A signal ranging from -10 to 50 gives Min -10 and Span 60.
            yAxis.ScaleRange.Span = signal.YAxisMaximumValue - signal.YAxisMinimumValue;
            yAxis.Title.Visible = true;
            // Single view allows 45 title characters before truncation, Multi view 35.
            yAxis.TitleText = FormatTitleText(signal, viewState == PlotControl.ViewState.Single ? 45 : 35, viewState);
        }

        private static string FormatTitleText(DBCSignal signal, int titleLenght, PlotControl.ViewState viewState)
        {
            string title = signal.SignalShortName ?? "";
            // Names over the limit keep limit-3 characters plus "...", so the result is exactly
            // the limit. A 50-character name with limit 45 becomes 42 characters plus "...".
            title = title.Length > titleLenght ? title.Substring(0, titleLenght - 3) + "..." : title;
            // The unit is appended in brackets only in Single view. Multi view titles get the unit
            // on a second line from FormatMultiViewTitleText.
            if (signal.strUnit != "" && viewState == PlotControl.ViewState.Single)
            {
                title += " [" + signal.strUnit + "]";
            }
            return title;
        }

        /// <summary>
        /// Does nothing outside Multi view. It rewrites the title so that names of different length
        /// sit centred in a common width, given as longestSignalNameLength.
        /// </summary>
        public static void FormatMultiViewTitleText(PlotYAxis yAxis, PlotControl.ViewState viewState, DBCSignal signal, int longestSignalNameLength)
        {
            string name = signal.SignalShortName ?? "";
            if (viewState == PlotControl.ViewState.Multi)
            {
                // Truncation uses the same 35-character rule as FormatTitleText. The padding below
                // compares the truncated length with longestSignalNameLength.
                name = name.Length > 35 ? name.Substring(0, 32) + "..." : name;
                string title = name;
                if (name.Length < longestSignalNameLength)
                {
                    // The left side gets the floor of half the missing width and the right side
                    // gets the rest. With a name of 7 and longest 12, the name is padded left to 9
                    // and then right to 12, with 2 spaces before and 3 after. The padding uses
                    // non-breaking spaces.
                    title = title.PadLeft(name.Length + (longestSignalNameLength - name.Length) / 2, '\u00A0');
                    title = title.PadRight(longestSignalNameLength, '\u00A0');
                }

                if (signal.strUnit != "")
                {
                    title += "\n[" + signal.strUnit + "]";
                }
                yAxis.TitleText = title;
            }
        }

        /// <summary>
        /// Switches only the major Y grid lines. The minor lines and the grid colour keep whatever
        /// SetYAxisProperties gave them.
        /// </summary>
        public static void SetSingleViewYAxisGridlines(PlotYAxis yAxis, GridlineVisibility visibility)
        {
            switch (visibility)
            {
                case GridlineVisibility.Default:
                    yAxis.GridLines.Major.Visible = true;
                    break;
                case GridlineVisibility.Hidden:
                    yAxis.GridLines.Major.Visible = false;
                    break;
            }
        }

        #endregion
        #region XAxis properties

        public static void SetXAxisProperties(PlotXAxis xAxis, PlotControl.ViewState viewState)
        {
            xAxis.Enabled = true;
            xAxis.ContextMenuEnabled = false;
            // Recomputes Span from the axis's current Max and Min, so the visible span follows
            // whatever limits are already set.
            xAxis.Span = xAxis.Max - xAxis.Min;
            xAxis.ScaleDisplay.TextWidthMinValue = 0.0;
            xAxis.ScaleDisplay.LineThickness = 2;
            xAxis.GridLines.Major.Thickness = GRIDLINE_THICKNESS;
            xAxis.Title.Font = new Font("Lucida Console", 11f, FontStyle.Regular, GraphicsUnit.Point, 0);
            xAxis.TitleText = "Time [s]";
            xAxis.Title.Visible = true;
            xAxis.Title.MarginSpacing = -1;
            xAxis.Title.MarginOuter = 1;
            xAxis.Title.TextLayout.AlignmentVertical.Margin = 1;
            xAxis.Title.TextLayout.AlignmentVertical.Style = StringAlignment.Center;
            xAxis.Tracking.RestoreValuesOnResume = false;
            // With MinSpan tracking and RestoreValuesOnResume off, the axis does not jump back to
            // the span it had before tracking paused.
            xAxis.Tracking.Style = PlotTrackingStyle.MinSpan;

            switch (viewState)
            {
                case PlotControl.ViewState.Single:
                    xAxis.DockMargin = 0;
                    xAxis.GridLines.Major.Visible = true;
                    xAxis.GridLines.Color = Color.DarkGray;
                    break;
                // Multi view hides all X grid lines, so only the data view's bottom border and the
                // annotation line separate the stacked views.
                case PlotControl.ViewState.Multi:
                    xAxis.DockMargin = 0;
                    xAxis.GridLines.Major.Visible = false;
                    xAxis.GridLines.Minor.Visible = false;
                    break;
            }

        }

        #endregion
        #region Channel properties

        /// <summary>
        /// Returns without changes when no named signal is given. Otherwise the trace takes the
        /// signal's colour and ring buffer size, with a fixed thickness of TRACELINE_THICKNESS.
        /// </summary>
        public static void SetChannelProperties(PlotChannelTrace channel, PlotControl.ViewState viewState, DBCSignal signal)
        {
            if (signal == null || signal.SignalFullName == null)
            {
                return;
            }
            channel.Color = signal.SignalColor;
            channel.RingBufferCount = signal.RingBufferSize;
            channel.Trace.Thickness = TRACELINE_THICKNESS;
        }

        #endregion
        #region DataCursor properties

        public static void SetDataCursorProperties(PlotDataCursorChannel Cursor, PlotYAxis YAxis, PlotControl.ViewState viewState)
        {
            // The cursor binds both its axis and its channel by the Y axis's name, so the channel
            // must carry that same name for the cursor to follow it.
            Cursor.YAxisName = YAxis.Name;
            Cursor.ChannelName = YAxis.Name;
            Cursor.UserCanEdit = false;
            Cursor.ContextMenuEnabled = false;
            Cursor.SnapToPoint = true;
            Cursor.Line.Thickness = 2;
            Cursor.Color = YAxis.Color;
            switch (viewState)
            {
                case PlotControl.ViewState.Single:
                    break;
                // In Multi view the second pointer is hidden. The cursor line turns black while
                // its window line keeps the axis colour.
                case PlotControl.ViewState.Multi:
                    Cursor.Pointer2.Visible = false;
                    Cursor.Window.Line.Color = Cursor.YAxis.Color;
                    Cursor.Color = Color.Black;
                    break;
            }
        }

        #endregion
        #region AnnotationLine properties

        public static void SetAnnotationLineProperties(PlotAnnotationLine annotationLine, PlotYAxis yAxis, PlotControl.ViewState viewState)
        {
            switch (viewState)
            {
                case PlotControl.ViewState.Single:
                    annotationLine.Visible = false;
                    return;
                case PlotControl.ViewState.Multi:
                    annotationLine.Visible = true;
                    // Places the line at the Y axis minimum, so the axis range must already be
                    // set.
                    annotationLine.Y = yAxis.Min;
                    annotationLine.Pen.Color = Color.Black;
                    annotationLine.Pen.Thickness = GRIDLINE_THICKNESS;
                    return;
            }
        }

        #endregion

        #region XAxis decimals

        /// <summary>
        /// Precision rises as the visible X span shrinks. A span of 5 gives 2 decimals, 0.05 gives
        /// 4, and exactly 1000 gives 1 because the tests are strict. A zero or negative span falls
        /// through to 5.
        /// </summary>
        public static void UpdateDecimalsOnAxis(PlotXAxis xAxis)
        {
            double maxXAxisValue = xAxis.Max;
            double minXAxisValue = xAxis.Min;
            double xAxisSpan = maxXAxisValue - minXAxisValue;

            if (xAxisSpan > 1000)
            {
                xAxis.ScaleDisplay.TextFormatting.Precision = 0;
            }
            else if (xAxisSpan > 10)
            {
                xAxis.ScaleDisplay.TextFormatting.Precision = 1;
            }
            else if (xAxisSpan > 1)
            {
                xAxis.ScaleDisplay.TextFormatting.Precision = 2;
            }
            else if (xAxisSpan > .1)
            {
                xAxis.ScaleDisplay.TextFormatting.Precision = 3;
            }
            else if (xAxisSpan > .01)
            {
                xAxis.ScaleDisplay.TextFormatting.Precision = 4;
            }
            else
            {
                xAxis.ScaleDisplay.TextFormatting.Precision = 5;
            }
        }

        #endregion
    }
}
