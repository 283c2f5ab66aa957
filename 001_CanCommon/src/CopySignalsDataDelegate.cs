/*
 * A handler type that receives a list of database signals.
 */
namespace CanCommon
{
    using System.Collections.Generic;

    /// <summary>
    /// The handler gets the caller's own list object, not a copy.
    /// </summary>
    public delegate void CopySignalsDataDelegate(List<DBCSignal> _SignalList);
}
