namespace JALVAVEL.Windows
{
	/// <summary>
	/// Event data for a section whose width changes.
	/// </summary>
	public class HeaderSectionWidthEventArgs : HeaderSectionEventArgs
	{
		private int _width;

		public HeaderSectionWidthEventArgs(HeaderSection item, int width)
			: base(item)
		{
			_width = width;
		}

		public int Width
		{
			get { return _width; }
		}
	}
}
