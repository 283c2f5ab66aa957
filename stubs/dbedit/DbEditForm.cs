// Stand-in for the external DBC database editor (dbedit.exe) that the CAN logger and its database
// dialog start; the real editor is another maker's program and can't be had here. It is a plain
// text editor for one DBC file: the file named on the command line is opened, the list on the
// left shows the file's messages (BO_ lines) and jumps to them, and Save writes the text back.
// "dbedit.exe --register" stores its own folder where the program looks the editor up.
using System;
using System.Drawing;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Microsoft.Win32;

namespace DbEdit
{
    public class DbEditForm : Form
    {
        /// <summary>
        /// The key, under HKEY_LOCAL_MACHINE, whose first value the program reads as the
        /// editor's folder.
        /// </summary>
        public const string InstallKey = @"Software\KVASER AB\DbEdit3";

        /// <summary>
        /// Only BO_ lines with a decimal identifier and a word name are found. Signals, nodes and
        /// attributes stay plain text that is never parsed or checked, where the real editor
        /// handles them as database objects.
        /// </summary>
        private static readonly Regex MessageLine = new Regex(@"^BO_\s+(\d+)\s+(\w+)\s*:", RegexOptions.Multiline);

        private readonly TextBox _text = new TextBox();
        private readonly ListBox _messages = new ListBox();
        private string _fileName;

        public DbEditForm(string fileName)
        {
            Text = "DBC Editor";
            ClientSize = new Size(800, 500);
            _text.Multiline = true;
            _text.ScrollBars = ScrollBars.Both;
            _text.WordWrap = false;
            _text.AcceptsTab = true;
            _text.Font = new Font(FontFamily.GenericMonospace, 10);
            _text.Dock = DockStyle.Fill;
            _text.TextChanged += (s, e) => ListMessages();
            _messages.Dock = DockStyle.Left;
            _messages.Width = 220;
            _messages.SelectedIndexChanged += (s, e) => GoToMessage();

            MenuStrip menu = new MenuStrip();
            ToolStripMenuItem file = new ToolStripMenuItem("File");
            file.DropDownItems.Add(new ToolStripMenuItem("Open...", null, (s, e) => OpenWithDialog(), Keys.Control | Keys.O));
            file.DropDownItems.Add(new ToolStripMenuItem("Save", null, (s, e) => Save(_fileName), Keys.Control | Keys.S));
            file.DropDownItems.Add(new ToolStripMenuItem("Save As...", null, (s, e) => Save(null)));
            file.DropDownItems.Add(new ToolStripMenuItem("Exit", null, (s, e) => Close()));
            menu.Items.Add(file);

            Controls.Add(_text);
            Controls.Add(_messages);
            Controls.Add(menu);
            MainMenuStrip = menu;

            if (!string.IsNullOrEmpty(fileName))
            {
                Open(fileName);
            }
        }

        private void Open(string fileName)
        {
            try
            {
                _text.Text = File.ReadAllText(fileName).Replace("\r\n", "\n").Replace("\n", Environment.NewLine);
                _fileName = fileName;
                Text = "DBC Editor - " + fileName;
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Open", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void OpenWithDialog()
        {
            using (OpenFileDialog dialog = new OpenFileDialog { Filter = "DBC files (*.dbc)|*.dbc|All files (*.*)|*.*" })
            {
                if (dialog.ShowDialog(this) == DialogResult.OK)
                {
                    Open(dialog.FileName);
                }
            }
        }

        private void Save(string fileName)
        {
            if (fileName == null)
            {
                using (SaveFileDialog dialog = new SaveFileDialog { Filter = "DBC files (*.dbc)|*.dbc", FileName = _fileName ?? "" })
                {
                    if (dialog.ShowDialog(this) != DialogResult.OK)
                    {
                        return;
                    }
                    fileName = dialog.FileName;
                }
            }
            // The text is written as it stands, with no check that it is a valid DBC file.
            File.WriteAllText(fileName, _text.Text);
            _fileName = fileName;
            Text = "DBC Editor - " + fileName;
        }

        private void ListMessages()
        {
            _messages.BeginUpdate();
            _messages.Items.Clear();
            foreach (Match m in MessageLine.Matches(_text.Text))
            {
                _messages.Items.Add(m.Groups[2].Value + " (" + m.Groups[1].Value + ")");
            }
            _messages.EndUpdate();
        }

        private void GoToMessage()
        {
            MatchCollection found = MessageLine.Matches(_text.Text);
            if (_messages.SelectedIndex >= 0 && _messages.SelectedIndex < found.Count)
            {
                _text.Select(found[_messages.SelectedIndex].Index, found[_messages.SelectedIndex].Length);
                _text.ScrollToCaret();
                _text.Focus();
            }
        }

        [STAThread]
        static int Main(string[] args)
        {
            if (args.Length == 1 && args[0] == "--register")
            {
                using (RegistryKey key = Registry.LocalMachine.CreateSubKey(InstallKey))
                {
                    key.SetValue("InstallDir", AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/', '\\'));
                }
                Console.WriteLine("Registered " + AppDomain.CurrentDomain.BaseDirectory);
                return 0;
            }
            Application.EnableVisualStyles();
            Application.Run(new DbEditForm(args.Length > 0 ? args[0] : null));
            return 0;
        }
    }
}
