namespace LoadLogFileCANLib
{
    // Worker thread finished
    public delegate void DelegateThreadFinished();
}
