/*
 * Shows a hand-built modal dialog in place of MessageBox so it can carry a check box, and
 * remembers a ticked answer per user in the registry. Show returns a stored answer without any UI;
 * otherwise it builds the form with buttons from ResultsOf and an icon from IconOf, runs it, and
 * stores the answer when the box was ticked.
 */
namespace CanCommon
{
    using System;
    using System.Drawing;
    using System.Windows.Forms;
    using Microsoft.Win32;

    /// <summary>
    /// A message box with a "don't show again" check box. The choice is kept per user in the
    /// registry, under HKCU\regKey, value valueName.
    /// </summary>
    public class MessageBoxCheck
    {
        /// <summary>
        /// Shows the message unless the user ticked the check box before; then it returns the
        /// answer given that time without showing anything. Ticking the box is stored only when
        /// the answer is dontShowAgainResult.
        /// </summary>
        public DialogResult Show(string regKey, string valueName, DialogResult dontShowAgainResult, string checkText,
                                 string text, string title, MessageBoxButtons buttons, MessageBoxIcon icon)
        {
            // OpenSubKey gives null for a missing key, so the null-conditional read yields null
            // and the dialog is shown.
            using (RegistryKey key = Registry.CurrentUser.OpenSubKey(regKey))
            {
                object stored = key?.GetValue(valueName);
                // A DWord value reads back as int; a value of any other kind is ignored and the
                // dialog is shown.
                if (stored is int)
                {
                    return (DialogResult)(int)stored;
                }
            }

            using (Form dialog = new Form())
            {
                dialog.Text = title;
                dialog.FormBorderStyle = FormBorderStyle.FixedDialog;
                dialog.MinimizeBox = dialog.MaximizeBox = dialog.ShowInTaskbar = false;
                dialog.StartPosition = FormStartPosition.CenterParent;
                dialog.ClientSize = new Size(380, 150);

                PictureBox picture = new PictureBox { Location = new Point(12, 12), Size = new Size(32, 32), Image = IconOf(icon)?.ToBitmap() };
                Label label = new Label { Location = new Point(56, 12), Size = new Size(312, 70), Text = text };
                CheckBox check = new CheckBox { Location = new Point(56, 88), AutoSize = true, Text = checkText };
                dialog.Controls.AddRange(new Control[] { picture, label, check });

                // Buttons are placed right to left from 12 pixels inside the right edge, each 75
                // wide with a 6 pixel gap: for YesNo, No lands at x 287 and Yes at 206, so the
                // first result stays leftmost.
                int x = dialog.ClientSize.Width - 12;
                DialogResult[] results = ResultsOf(buttons);
                for (int i = results.Length - 1; i >= 0; i--)
                {
                    // The button text is the enum name, such as "Retry"; setting DialogResult
                    // makes a click close the dialog with that result.
                    Button button = new Button { Text = results[i].ToString(), DialogResult = results[i], Size = new Size(75, 23) };
                    x -= button.Width + 6;
                    button.Location = new Point(x, 115);
                    dialog.Controls.Add(button);
                    // The first result, such as Yes or OK, is the one Enter chooses.
                    if (i == 0)
                    {
                        dialog.AcceptButton = button;
                    }
                }

                DialogResult result = dialog.ShowDialog();
                // Read before the using block disposes the form; a ticked box with any other
                // answer stores nothing, so the dialog is shown again next time.
                if (check.Checked && result == dontShowAgainResult)
                {
                    using (RegistryKey key = Registry.CurrentUser.CreateSubKey(regKey))
                    {
                        key.SetValue(valueName, (int)result, RegistryValueKind.DWord);
                    }
                }
                return result;
            }
        }

        private static DialogResult[] ResultsOf(MessageBoxButtons buttons)
        {
            switch (buttons)
            {
                case MessageBoxButtons.OKCancel: return new[] { DialogResult.OK, DialogResult.Cancel };
                case MessageBoxButtons.AbortRetryIgnore: return new[] { DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore };
                case MessageBoxButtons.YesNoCancel: return new[] { DialogResult.Yes, DialogResult.No, DialogResult.Cancel };
                case MessageBoxButtons.YesNo: return new[] { DialogResult.Yes, DialogResult.No };
                case MessageBoxButtons.RetryCancel: return new[] { DialogResult.Retry, DialogResult.Cancel };
                // MessageBoxButtons.OK and any other value give a single OK button.
                default: return new[] { DialogResult.OK };
            }
        }

        private static Icon IconOf(MessageBoxIcon icon)
        {
            switch (icon)
            {
                // Hand and Stop share Error's value, Exclamation shares Warning's and Asterisk
                // shares Information's, so they match these cases too.
                case MessageBoxIcon.Error: return SystemIcons.Error;
                case MessageBoxIcon.Warning: return SystemIcons.Warning;
                case MessageBoxIcon.Question: return SystemIcons.Question;
                case MessageBoxIcon.Information: return SystemIcons.Information;
                // None gives null, and the null-conditional ToBitmap then leaves the picture box
                // empty.
                default: return null;
            }
        }
    }
}
