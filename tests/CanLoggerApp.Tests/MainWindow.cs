using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using CANLib;
using CanLoggerApp;
using LoadLogFileCANLib;

namespace CanLoggerApp.Tests
{
    /// <summary>
    /// The program's main window, built as Main builds it, with its private members at hand.
    /// </summary>
    internal sealed class MainWindow : IDisposable
    {
        public static readonly string DataDir = Path.Combine(Path.GetDirectoryName(typeof(MainWindow).Assembly.Location), "Data");

        public readonly CanPc Form;

        public MainWindow()
        {
            Form = new CanPc();
            // The splash screen closes when the window loads; it is never shown here.
            Call("CloseSplash");
            // A handle, so that the devices' threads hand their calls to this thread as they do
            // in the program.
            IntPtr handle = Form.Handle;
        }

        public T Get<T>(string name)
        {
            return (T)typeof(CanPc).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(Form);
        }

        public void Set(string name, object value)
        {
            typeof(CanPc).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).SetValue(Form, value);
        }

        public object Call(string name, params object[] args)
        {
            MethodInfo method = typeof(CanPc).GetMethod(name, BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public);
            try
            {
                return method.Invoke(method.IsStatic ? null : Form, args);
            }
            catch (TargetInvocationException ex)
            {
                throw ex.InnerException;
            }
        }

        /// <summary>
        /// The log player on software channel 0, playing sample.asc as fast as it can, once.
        /// </summary>
        public static LoadLogFileDevice Player()
        {
            var player = new LoadLogFileDevice("Play log file");
            player.LogFileName = Path.Combine(DataDir, "sample.asc");
            player.RealTimeLogPlayBack = false;
            player.LoopPlayback = false;
            player.PlaybackChannel = -1;
            player.isActive = true;
            player.SoftwareChannel = 0;
            return player;
        }

        public void UseDevices(params IDevice[] devices)
        {
            Set("_CANDevicesList", new List<IDevice>(devices));
        }

        /// <summary>
        /// Goes on bus as Start does and lets the window run until the player has played its
        /// file and taken the window off the bus.
        /// </summary>
        public void PlayToEnd()
        {
            Call("GoOnOffBus_Click", Form, EventArgs.Empty);
            Assert(Get<bool>("_isOnBus"), "on bus");
            Stopwatch watch = Stopwatch.StartNew();
            while (Get<bool>("_isOnBus") && watch.Elapsed < TimeSpan.FromSeconds(30))
            {
                Application.DoEvents();
                Thread.Sleep(10);
            }
            Assert(!Get<bool>("_isOnBus"), "off bus at the end of the file");
        }

        /// <summary>
        /// Answers the next dialog of type T that the window shows: fill sets its fields and
        /// presses a button.
        /// </summary>
        public static void Answer<T>(Action<T> fill) where T : Form
        {
            var timer = new System.Windows.Forms.Timer { Interval = 50 };
            timer.Tick += (sender, e) =>
            {
                T dialog = Application.OpenForms.OfType<T>().FirstOrDefault();
                if (dialog != null && dialog.Visible)
                {
                    timer.Stop();
                    fill(dialog);
                }
            };
            timer.Start();
        }

        public static TControl Control<TControl>(Form dialog, string name)
        {
            return (TControl)dialog.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(dialog);
        }

        private static void Assert(bool condition, string what)
        {
            if (!condition)
            {
                throw new Exception("Expected: " + what);
            }
        }

        public void Dispose()
        {
            foreach (IDevice dev in Get<List<IDevice>>("_CANDevicesList"))
            {
                dev.Dispose();
            }
            Form.Dispose();
        }
    }
}
