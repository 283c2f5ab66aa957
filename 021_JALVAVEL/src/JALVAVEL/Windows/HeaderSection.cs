using System;
using System.Drawing;
using System.Windows.Forms;

namespace JALVAVEL.Windows
{
	/// <summary>
	/// One column of a Header. Saved projects key column widths by GetType().ToString() plus
	/// Text, so this type keeps its name.
	/// </summary>
	public class HeaderSection
	{
		private Bitmap _bitmap;
		private HorizontalAlignment _contentAlign = HorizontalAlignment.Left;
		private LeftRightAlignment _imageAlign = LeftRightAlignment.Left;
		private RightToLeft _rightToLeft = RightToLeft.No;
		private HeaderSectionSortMarks _sortMark = HeaderSectionSortMarks.Non;
		private string _text = "";
		private int _width = 100;

		internal Header owner;

		public HeaderSection()
		{
		}

		public Bitmap Bitmap
		{
			get { return _bitmap; }
			set { _bitmap = value; Changed(); }
		}

		public HorizontalAlignment ContentAlign
		{
			get { return _contentAlign; }
			set { _contentAlign = value; Changed(); }
		}

		public LeftRightAlignment ImageAlign
		{
			get { return _imageAlign; }
			set { _imageAlign = value; Changed(); }
		}

		/// <summary>
		/// Widest the user can drag the section to; 0 means no limit.
		/// </summary>
		public int MaxWidth { get; set; }

		/// <summary>
		/// Narrowest the user can drag the section to.
		/// </summary>
		public int MinWidth { get; set; }

		public RightToLeft RightToLeft
		{
			get { return _rightToLeft; }
			set { _rightToLeft = value; Changed(); }
		}

		/// <summary>
		/// The arrow shown at the right of the section; the header never sets it itself.
		/// </summary>
		public HeaderSectionSortMarks SortMark
		{
			get { return _sortMark; }
			set { _sortMark = value; Changed(); }
		}

		public object Tag { get; set; }

		public string Text
		{
			get { return _text; }
			set { _text = value ?? ""; Changed(); }
		}

		public int Width
		{
			get { return _width; }
			set { _width = Math.Max(value, 0); Changed(); }
		}

		/// <summary>
		/// ContentAlign as the alignment of a StringFormat, for the caption and the cells below.
		/// </summary>
		internal StringAlignment TextAlignment
		{
			get
			{
				return _contentAlign == HorizontalAlignment.Center ? StringAlignment.Center
					: _contentAlign == HorizontalAlignment.Right ? StringAlignment.Far : StringAlignment.Near;
			}
		}

		private void Changed()
		{
			if (owner != null)
			{
				owner.Invalidate();
			}
		}
	}
}
