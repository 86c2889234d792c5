// Part of a stand-in for the Office interop assemblies, written from this project's callers.

using System;
using System.Drawing;
using System.Windows.Forms;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>
    /// The small modal dialog behind <see cref="Application.InputBox"/>: a prompt, a text box,
    /// OK and Cancel. OK closes it only when the check accepts the text; otherwise it shows the
    /// check's complaint and stays open.
    /// </summary>
    internal sealed class InputBoxDialog : Form
    {
        private readonly TextBox answer;
        private readonly Func<string, bool> accepts;
        private readonly string complaint;

        public InputBoxDialog(string prompt, string title, string initial, Func<string, bool> accepts, string complaint)
        {
            this.accepts = accepts;
            this.complaint = complaint;

            Text = title;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            MinimizeBox = false;
            MaximizeBox = false;
            ShowInTaskbar = false;
            ClientSize = new Size(400, 136);

            var label = new Label { Text = prompt, Location = new Point(12, 12), Size = new Size(376, 48) };
            answer = new TextBox { Text = initial, Location = new Point(12, 66), Size = new Size(376, 23) };
            var ok = new Button { Text = "OK", Location = new Point(232, 100), Size = new Size(75, 25) };
            var cancel = new Button { Text = "Cancel", Location = new Point(313, 100), Size = new Size(75, 25), DialogResult = DialogResult.Cancel };
            ok.Click += OnOk;

            Controls.Add(label);
            Controls.Add(answer);
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        private void OnOk(object sender, EventArgs e)
        {
            if (accepts(answer.Text))
            {
                DialogResult = DialogResult.OK;
                return;
            }
            MessageBox.Show(this, complaint, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            answer.Focus();
            answer.SelectAll();
        }
    }
}
