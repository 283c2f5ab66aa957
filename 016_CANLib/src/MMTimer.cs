using System;
using System.Diagnostics;
using System.Threading;

namespace CANLib
{
    /// <summary>
    /// Multimedia-style timer: raises Tick once (OneShot) or every Period milliseconds (Periodic)
    /// on its own high-priority thread. Periods are kept against a stopwatch, so ticks do not
    /// drift when a handler runs long.
    /// </summary>
    public class MMTimer
    {
        private static readonly TimerCaps caps = new TimerCaps { periodMin = 1, periodMax = 1000000 };

        private readonly object _lock = new object();
        private Thread _thread;
        private volatile bool _running;
        private int _period = 1;

        public event EventHandler Tick;

        public static TimerCaps Capabilities
        {
            get { return caps; }
        }

        public TimerMode Mode { get; set; } = TimerMode.Periodic;

        /// <summary>
        /// Timer resolution in milliseconds. The stopwatch is always finer, so it is only kept.
        /// </summary>
        public int Resolution { get; set; }

        public int Period
        {
            get { return _period; }
            set
            {
                if (value < caps.periodMin || value > caps.periodMax)
                    throw new ArgumentOutOfRangeException("Period", value, "Timer period out of range");
                _period = value;
            }
        }

        public bool IsRunning
        {
            get { return _running; }
        }

        public void Start()
        {
            lock (_lock)
            {
                if (_running)
                    return;
                _running = true;
                try
                {
                    _thread = new Thread(Run) { IsBackground = true, Priority = ThreadPriority.Highest, Name = "MMTimer" };
                    _thread.Start();
                }
                catch (Exception e)
                {
                    _running = false;
                    throw new TimerStartException("Unable to start multimedia timer: " + e.Message);
                }
            }
        }

        public void Stop()
        {
            Thread t;
            lock (_lock)
            {
                _running = false;
                t = _thread;
                _thread = null;
                Monitor.PulseAll(_lock);
            }
            // Stop may be called from a Tick handler; the timer thread then ends by itself.
            if (t != null && t != Thread.CurrentThread)
                t.Join();
        }

        private void Run()
        {
            Stopwatch sw = Stopwatch.StartNew();
            long next = _period;
            while (true)
            {
                lock (_lock)
                {
                    long wait;
                    while (_running && (wait = next - sw.ElapsedMilliseconds) > 0)
                        Monitor.Wait(_lock, (int)Math.Min(wait, int.MaxValue));
                    if (!_running || _thread != Thread.CurrentThread)
                        return;
                }
                Tick?.Invoke(this, EventArgs.Empty);
                if (Mode == TimerMode.OneShot)
                {
                    lock (_lock)
                    {
                        if (_thread == Thread.CurrentThread)
                        {
                            _running = false;
                            _thread = null;
                        }
                    }
                    return;
                }
                next += _period;
                // After a stall, skip the missed ticks instead of firing them in a burst.
                if (next < sw.ElapsedMilliseconds)
                    next = sw.ElapsedMilliseconds + _period;
            }
        }
    }
}
