namespace CANLib
{
    /// <summary>
    /// InitializeBool must be the first call on any driver.
    /// </summary>
    public interface IDriver
    {
        /// <summary>
        /// ALWAYS have to first InitializeBool() very first function we call in the real driver.
        /// this is for drivers that have not been changed over yet
        /// </summary>
        bool InitializeBool();
    }
}
