/*
 * Sort mark values for a header section, where None and Non both mean zero.
 */
using System;

namespace JALVAVEL.Windows
{
	[Serializable()]
	public enum HeaderSectionSortMarks
	{
		Non  = 0x00,
		None = Non,
		Up   = 0x400,
		Down = 0x200,
	}
}
