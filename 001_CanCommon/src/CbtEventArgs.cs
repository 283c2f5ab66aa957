/*
 * Event data describing a window: handle, title, class name, dialog flag.
 */
using System;
using System.Windows.Forms;

namespace CanCommon
{
   public class CbtEventArgs : EventArgs
    {
        public IntPtr Handle;
        public string Title;
        public string ClassName;
        public Boolean IsDialogWindow;
    }
}
