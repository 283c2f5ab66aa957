namespace CanCommon
{
    using System.Collections.Generic;

    /// <summary>
    /// The main window fills controlList with the views it shows.
    /// </summary>
    public delegate void ControlListDelegate(List<ICANDataGUIInterface> controlList);
}
