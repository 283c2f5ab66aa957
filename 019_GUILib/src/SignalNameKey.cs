using System;

namespace GUILib
{
    /// <summary>
    /// Sort key of a data view row: the signal's key text (short name, channel, signal name, ID
    /// and multiplexer value).
    /// </summary>
    public class SignalNameKey : IComparable
    {
        string _name;

        public SignalNameKey(string name)
        {
            this._name = name;
        }

        public int CompareTo(object obj)
        {
            return string.CompareOrdinal(_name, ((SignalNameKey)obj)._name);
        }
    }
}
