namespace JALVAVEL.Windows
{
	/// <summary>
	/// Event data for a section move that a handler may refuse by clearing Accepted.
	/// </summary>
	public class HeaderSectionOrderConformableEventArgs : HeaderSectionOrderEventArgs
	{
		public HeaderSectionOrderConformableEventArgs(HeaderSection item, int order)
			: base(item, order)
		{
			Accepted = true;
		}

		public bool Accepted { get; set; }
	}
}
