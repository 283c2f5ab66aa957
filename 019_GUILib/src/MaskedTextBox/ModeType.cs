/*
 * Three mode values: hex is 1, so dec is 2 and text is 3.
 */
namespace GUILib.MaskedTextBox
{
    public enum ModeType
    {
        hex = 1,
        dec,
        text
    }
}
