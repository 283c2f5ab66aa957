namespace JALVAVEL.Windows
{
	/// <summary>
	/// Event data for a section that moves to another position.
	/// </summary>
	public class HeaderSectionOrderEventArgs : HeaderSectionEventArgs
	{
		private int _order;

		public HeaderSectionOrderEventArgs(HeaderSection item, int order)
			: base(item)
		{
			_order = order;
		}

		public int Order
		{
			get { return _order; }
		}
	}
}
