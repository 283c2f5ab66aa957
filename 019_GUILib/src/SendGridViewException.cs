using System;

namespace GUILib
{
    /// <summary>
    /// A value entered in the send grid that cannot be sent.
    /// </summary>
    [Serializable]
    public class SendGridViewException : Exception
    {
        public SendGridViewException(string message, Exception inner)
            : base(message, inner)
        {
        }
    }
}
