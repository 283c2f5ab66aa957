namespace SystemDefinitions
{
    /// <summary>
    /// Data types of signal values, as CSignalObject.DataType holds them.
    /// </summary>
    public static class VariableType
    {
        /// <summary>
        /// Unsigned integer.
        /// </summary>
        public const int ULONG = 1;
    }
}
