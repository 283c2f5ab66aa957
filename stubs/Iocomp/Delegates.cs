// Stand-in for the event delegates of the commercial Iocomp plotting control (Iocomp.Delegates).
using Iocomp.Classes;

namespace Iocomp.Delegates
{
    public delegate void PlotPropertyChangedEventHandler(object sender, PropertyChangedEventArgs e);

    public delegate void PlotDataCursorCustomizeHintTextEventHandler(object sender, PlotDataCursorCustomizeHintTextEventArgs e);
}
