/*
 * Flag bits describing where a point falls relative to the header, plus a struct pairing those
 * bits with a section.
 */
using System;

namespace JALVAVEL.Windows
{
	[Flags()]
	public enum HitTestArea
	{
		NoWhere       = 0x01,
		OnHeader      = 0x02,
		OnDivider     = 0x04,
		OnDividerOpen = 0x08,
		OnFilter      = 0x10,
		OnFilterButton= 0x20,
		Above         = 0x100,
		Below         = 0x200,
		ToLeft        = 0x800,
		ToRight       = 0x400,
	}
	public struct HitTestInfo
	{
		public HitTestArea fArea;
		public HeaderSection section;
	}
}
