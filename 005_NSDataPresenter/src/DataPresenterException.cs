using System;

namespace NSDataPresenter
{
    /// <summary>
    /// Thrown when a signal cannot be decoded from or encoded into a frame.
    /// </summary>
    public class DataPresenterException : ApplicationException
    {
        public DataPresenterException(string message)
            : base(message)
        {
        }
    }
}
