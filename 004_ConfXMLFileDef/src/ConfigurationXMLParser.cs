using System;
using System.Drawing;

namespace ConfigurationXMLParser
{
    /// <summary>
    /// Thrown when a project file cannot be read as a project: a wrong root element, missing
    /// version information or a value that does not parse.
    /// </summary>
    public class XMLParserException : Exception
    {
        public XMLParserException(string message, Exception innerException)
            : base(message, innerException)
        {
        }
    }

    /// <summary>
    /// Position and state of one tab page's window, as the tab float manager reports it.
    /// </summary>
    public class floating_window
    {
        public string PAGENAME { get; set; }
        public Rectangle BOUNDS { get; set; }
        public bool MAXIMIZED { get; set; }
        public bool FLOATING { get; set; }

        public floating_window(string pageName, Rectangle bounds, bool maximized, bool floating)
        {
            PAGENAME = pageName;
            BOUNDS = bounds;
            MAXIMIZED = maximized;
            FLOATING = floating;
        }
    }
}
