using System.Collections.ObjectModel;

namespace JALVAVEL.Windows
{
	/// <summary>
	/// The sections of a Header, left to right. A section added here redraws its header when it
	/// changes.
	/// </summary>
	public class HeaderSectionCollection : Collection<HeaderSection>
	{
		private Header _owner;

		internal HeaderSectionCollection(Header owner)
		{
			_owner = owner;
		}

		protected override void InsertItem(int index, HeaderSection item)
		{
			base.InsertItem(index, item);
			item.owner = _owner;
			_owner.Invalidate();
		}
	}
}
