/*
 * Declares the handler signature taking a sender and HeaderSectionOrderConformableEventArgs.
 */
namespace JALVAVEL.Windows
{
	public delegate void HeaderSectionOrderConformableEventHandler(object sender, HeaderSectionOrderConformableEventArgs e);
}
