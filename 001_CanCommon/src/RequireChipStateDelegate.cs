namespace CanCommon
{
    /// <summary>
    /// A view asks for the chip state of the device behind softwareChannel.
    /// </summary>
    public delegate void RequireChipStateDelegate(int softwareChannel);
}
