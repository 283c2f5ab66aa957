// Stand-in for the plot toolbar of the commercial Iocomp plotting control
// (Iocomp.Instrumentation.Plotting.PlotToolBarStandard and Iocomp.Classes.PlotToolBarButton):
// a Windows Forms ToolBar whose buttons run their Command on the Plot.
using System.Linq;
using System.Windows.Forms;
using Iocomp.Classes;
using Iocomp.Types;

namespace Iocomp.Classes
{
    public class PlotToolBarButton : ToolBarButton
    {
        public PlotToolBarCommandStyle Command { get; set; }

        public void LoadingBegin() { }

        public void LoadingEnd() { }
    }
}

namespace Iocomp.Instrumentation.Plotting
{
    public class PlotToolBarStandard : ToolBar
    {
        private static readonly PlotToolBarCommandStyle[][] Groups = {
            new[] { PlotToolBarCommandStyle.Select, PlotToolBarCommandStyle.ZoomBox, PlotToolBarCommandStyle.DataCursor },
            new[] { PlotToolBarCommandStyle.ScrollAxesEnabled, PlotToolBarCommandStyle.ZoomAxesEnabled },
        };

        public Plot Plot { get; set; }

        public void LoadingBegin() => SuspendLayout();

        public void LoadingEnd() => ResumeLayout();

        /// <summary>A mode button stays pushed, and the other buttons of its group come up.</summary>
        protected override void OnButtonClick(ToolBarButtonClickEventArgs e)
        {
            base.OnButtonClick(e);
            if (!(e.Button is PlotToolBarButton button) || Plot == null) {
                return;
            }
            PlotToolBarCommandStyle[] group = Groups.FirstOrDefault(g => g.Contains(button.Command));
            if (group != null) {
                foreach (PlotToolBarButton other in Buttons.OfType<PlotToolBarButton>().Where(b => group.Contains(b.Command))) {
                    other.Pushed = other == button;
                }
            }
            Plot.RunCommand(button.Command);
        }
    }
}
