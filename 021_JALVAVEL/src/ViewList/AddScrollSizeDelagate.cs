/*
 * Declares a parameterless, assembly-internal callback type that returns nothing.
 */
namespace ViewList
{
	internal delegate void AddScrollSizeDelagate();
}
