namespace CanCommon
{
    using System.Collections.Generic;

    /// <summary>
    /// The software channel names a database can be bound to, as the channel column lists them.
    /// </summary>
    public class SoftwareChannelsList : List<string>
    {
    }
}
