using System.Drawing;

namespace GUILib
{
    /// <summary>
    /// The colours of the main window's tool bars and status texts.
    /// </summary>
    public static class ModernColors
    {
        public static readonly Color SoftBlack = Color.FromArgb(25, 25, 25);
        public static readonly Color Green = Color.FromArgb(76, 175, 80);
        public static readonly Color Blue = Color.FromArgb(33, 150, 243);
        public static readonly Color Red = Color.FromArgb(224, 110, 110);
        public static readonly Color Brown = Color.FromArgb(121, 85, 72);
        public static readonly Color Yellow = Color.FromArgb(255, 193, 7);
    }
}
