namespace CanCommon
{
    using System.Collections.Generic;

    /// <summary>
    /// A view asks the main window for signals of the other views; the handler adds the chosen
    /// ones to signalListCopyTo.
    /// </summary>
    public delegate void CopySignalsDelegate(object sender, List<DBCSignal> signalListCopyTo);
}
