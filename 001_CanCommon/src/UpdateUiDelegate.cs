namespace CanCommon
{
    /// <summary>
    /// A dialog tells its parent to redraw after it changed the parent's list.
    /// </summary>
    public delegate void UpdateUiDelegate();
}
