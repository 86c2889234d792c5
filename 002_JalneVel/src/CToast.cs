using System.Drawing;
using System.Linq;
using System.Threading;
using System.Windows.Forms;

namespace JalneVel
{
    /// <summary>
    /// Non-modal notices at the bottom right of the primary screen that close themselves. Any thread
    /// may call these and none waits: a notice opens on the thread of one of the program's open windows,
    /// or, with none open, on a thread of its own (Mono's Windows Forms does not take two message
    /// loops beside each other well).
    /// </summary>
    public class CToast
    {
        public static void Alert(string message, string title = "")
        {
            Show(message, title, Color.SteelBlue);
        }

        public static void Success(string message)
        {
            Show(message, string.Empty, Color.SeaGreen);
        }

        public static void Err(string message)
        {
            Show(message, string.Empty, Color.Firebrick);
        }

        private static void Show(string message, string title, Color color)
        {
            // A window of the program that is not a notice, on this thread when there is one.
            var owners = Application.OpenForms.Cast<Form>().Where(f => f.Name != nameof(CToast) && f.IsHandleCreated && !f.IsDisposed).ToList();
            var owner = owners.FirstOrDefault(f => !f.InvokeRequired) ?? owners.FirstOrDefault();
            if (owner != null)
            {
                owner.BeginInvoke(new System.Action(() => Build(message, title, color).Show()));
                return;
            }
            var thread = new Thread(() => Application.Run(Build(message, title, color)));
            thread.IsBackground = true;
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
        }

        private static Form Build(string message, string title, Color color)
        {
            var form = new Form
            {
                Name = nameof(CToast),
                Text = title,
                FormBorderStyle = FormBorderStyle.None,
                ShowInTaskbar = false,
                TopMost = true,
                StartPosition = FormStartPosition.Manual,
                BackColor = color,
                Size = new Size(320, 80),
            };
            form.Controls.Add(new Label
            {
                Text = string.IsNullOrEmpty(title) ? message : title + "\n" + message,
                ForeColor = Color.White,
                Dock = DockStyle.Fill,
                TextAlign = ContentAlignment.MiddleCenter,
            });
            var area = Screen.PrimaryScreen.WorkingArea;
            form.Location = new Point(area.Right - form.Width - 12, area.Bottom - form.Height - 12);
            var timer = new System.Windows.Forms.Timer { Interval = 3000 };
            timer.Tick += (s, e) => form.Close();
            form.Shown += (s, e) => timer.Start();
            form.FormClosed += (s, e) => timer.Dispose();
            return form;
        }
    }
}
