using System;

namespace JALVAVEL.Windows
{
	/// <summary>
	/// Event data naming the header section concerned.
	/// </summary>
	public class HeaderSectionEventArgs : EventArgs
	{
		private HeaderSection _item;

		public HeaderSectionEventArgs(HeaderSection item)
		{
			_item = item;
		}

		public HeaderSection Item
		{
			get { return _item; }
		}
	}
}
