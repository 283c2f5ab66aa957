using System.Drawing;

namespace ViewList
{
    /// <summary>
    /// An off-screen bitmap that a whole view is drawn in through g, then copied to the screen in
    /// one step by Render, so rows do not flicker while they are redrawn.
    /// </summary>
    public class MemGraphics
    {
        private Bitmap _bitmap;

        public Graphics g { get; private set; }

        /// <summary>
        /// Replaces the bitmap by one of the given size; a size of zero leaves no buffer.
        /// </summary>
        public bool CreateDoubleBuffer(int width, int height)
        {
            if (g != null)
            {
                g.Dispose();
                _bitmap.Dispose();
                g = null;
                _bitmap = null;
            }
            if (width > 0 && height > 0)
            {
                _bitmap = new Bitmap(width, height);
                g = Graphics.FromImage(_bitmap);
            }
            return CanDoubleBuffer();
        }

        public bool CanDoubleBuffer()
        {
            return g != null;
        }

        public void Render(Graphics target)
        {
            if (_bitmap != null)
            {
                target.DrawImageUnscaled(_bitmap, 0, 0);
            }
        }
    }
}
