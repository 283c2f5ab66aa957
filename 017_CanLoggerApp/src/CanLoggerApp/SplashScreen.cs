using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace CanLoggerApp
{
    /// <summary>
    /// The start-up window, run on its own thread while the main window is built. The main window
    /// closes it with CloseSplash from its own thread.
    /// </summary>
    public class SplashScreen : Form
    {
        private readonly object _closeLock = new object();
        private bool _closeRequested;

        public SplashScreen()
        {
            FormBorderStyle = FormBorderStyle.None;
            StartPosition = FormStartPosition.CenterScreen;
            ShowInTaskbar = false;
            BackColor = Color.White;
            ClientSize = new Size(420, 160);

            Assembly assembly = Assembly.GetExecutingAssembly();
            var title = (AssemblyTitleAttribute)Attribute.GetCustomAttribute(assembly, typeof(AssemblyTitleAttribute));
            Label titleLabel = new Label
            {
                Text = (title != null ? title.Title : assembly.GetName().Name) + "\n" + Application.ProductVersion + "\n\nLoading...",
                Font = new Font("Segoe UI", 14F, FontStyle.Regular, GraphicsUnit.Point),
                TextAlign = ContentAlignment.MiddleCenter,
                Dock = DockStyle.Fill
            };
            Controls.Add(titleLabel);
        }

        /// <summary>
        /// Closes the splash screen from any thread; a request made before the window exists
        /// closes it as soon as it is shown.
        /// </summary>
        public void CloseSplash()
        {
            lock (_closeLock)
            {
                _closeRequested = true;
                if (IsHandleCreated)
                {
                    BeginInvoke(new MethodInvoker(CloseOnce));
                }
            }
        }

        private void CloseOnce()
        {
            if (!IsDisposed)
            {
                Close();
            }
        }

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            lock (_closeLock)
            {
                if (_closeRequested)
                {
                    BeginInvoke(new MethodInvoker(CloseOnce));
                }
            }
        }
    }
}
