/*
 * Application exception carrying only a message, for timer start failures.
 */
using System;

namespace CANLib
{
    public class TimerStartException : ApplicationException
    {
        public TimerStartException(string message) : base(message)
        {
        }
    }
}
