/*
 * Declares a callback type with no parameters and no return value.
 */
namespace GUILib
{
    public delegate void SignalDataValueChangedDelegate();
}
