// Stand-in for the enums of the commercial Iocomp plotting control (Iocomp.Types); only the
// members that 018 GraphControl and 009 WindowsApplication1 use. Numbers the callers cast from
// (menu indexes, designer values) are kept.
namespace Iocomp.Types
{
    public enum BorderStyleControl { None, Raised }

    public enum PlotClippingStyle { Inside }

    /// <summary>
    /// 018 casts its cursor-style menu index to this and back: XY, X, Y, then the two-pointer
    /// styles from Period on. Vertical, its plain one-pointer cursor, is the Y entry.
    /// </summary>
    public enum PlotDataCursorMultipleStyle { ValuesXY, ValuesX, ValuesY, Period, PeakPeak, Frequency, InverseDeltaY, Vertical = ValuesY }

    public enum PlotTrackingStyle { MinSpan, TextValueMinimum }

    public enum PlotDataViewAxesControlStyle { None, MouseBoth }

    public enum TextRotation { Default }

    public enum ScaleGeneratorStyle { Auto, Fixed }

    /// <summary>Custom turns a Y title to run along the axis; Local writes it level.</summary>
    public enum PlotAutoRotation { Custom, Local }

    /// <summary>ZoomBox is the toolbar's box zoom.</summary>
    public enum PlotDataViewMouseMode { PanAndZoom, DataCursors, ZoomBox }

    /// <summary>Numerical (2 in 009's designer) shows as many digits as the value needs.</summary>
    public enum PrecisionStyle { Numerical = 2 }

    /// <summary>UTDateTime (5 in 009's designer) reads X as an OLE date in days.</summary>
    public enum TextFormatDoubleStyle { Value = 0, UTDateTime = 5 }

    /// <summary>
    /// 009's "Tracking Resume" button sets no command, so Resume is the default.
    /// </summary>
    public enum PlotToolBarCommandStyle { Resume, None, Pause, ScrollAxesEnabled, ZoomAxesEnabled, ZoomOut, ZoomIn, Select, ZoomBox, DataCursor, Edit, Copy, Save, Print, Preview }
}
