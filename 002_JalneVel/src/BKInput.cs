/*
 * Shows a small modal input dialog built in code and gives back what the user typed. The form is
 * disposed when the call returns, so the text is read while it still exists.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace JalneVel
{
    public class BKInput
    {
        /// <summary>A modal input box showing prompt, with defaultValue filled in; the text on OK, "" on Cancel or close.</summary>
        public static string ShowInput(string prompt, string title, object defaultValue)
        {
            using (var form = new Form
            {
                Text = title,
                FormBorderStyle = FormBorderStyle.FixedDialog,
                MinimizeBox = false,
                MaximizeBox = false,
                ShowInTaskbar = false,
                TopMost = true,
                StartPosition = FormStartPosition.CenterScreen,
                ClientSize = new Size(360, 128),
            })
            {
                var box = new TextBox { Text = Convert.ToString(defaultValue), Location = new Point(12, 56), Width = 336 };
                var ok = new Button { Text = "确定", DialogResult = DialogResult.OK, Location = new Point(192, 92) };
                var cancel = new Button { Text = "取消", DialogResult = DialogResult.Cancel, Location = new Point(273, 92) };
                form.Controls.Add(new Label { Text = prompt, Location = new Point(12, 12), Size = new Size(336, 40) });
                form.Controls.AddRange(new Control[] { box, ok, cancel });
                // Enter presses OK and Esc presses Cancel, so the dialog can be used from the
                // keyboard alone.
                form.AcceptButton = ok;
                form.CancelButton = cancel;
                // Closing with the title-bar button also gives Cancel, so every way out except OK
                // yields an empty string. The box's text is read after ShowDialog returns but
                // before the using block disposes the form.
                return form.ShowDialog() == DialogResult.OK ? box.Text : string.Empty;
            }
        }
    }
}
