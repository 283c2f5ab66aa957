namespace ViewList
{
    /// <summary>
    /// Time in seconds between the last two frames held under one fixed-view key.
    /// </summary>
    public class CDeltaTime
    {
        public CDeltaTime(double deltaTime)
        {
            DeltaTime = deltaTime;
        }

        public double DeltaTime { get; set; }
    }
}
