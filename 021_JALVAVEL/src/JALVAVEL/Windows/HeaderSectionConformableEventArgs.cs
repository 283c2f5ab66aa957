namespace JALVAVEL.Windows
{
	/// <summary>
	/// Event data for a section event that a handler may refuse by clearing Accepted.
	/// </summary>
	public class HeaderSectionConformableEventArgs : HeaderSectionEventArgs
	{
		public HeaderSectionConformableEventArgs(HeaderSection item)
			: base(item)
		{
			Accepted = true;
		}

		public bool Accepted { get; set; }
	}
}
