/*
 * A bindable list of unsigned integers that adds nothing to BindingList.
 */
namespace CanCommon
{
    using System.ComponentModel;

    public class DlcList : BindingList<uint>
    {
        public DlcList()
        {
        }
    }
}
