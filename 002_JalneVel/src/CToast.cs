using System.Drawing;
using System.Threading;
using System.Windows.Forms;

namespace JalneVel
{
    /// <summary>
    /// Non-modal notices at the bottom right of the primary screen that close themselves. Each runs
    /// on a thread of its own, so any thread may call these and none waits.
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
            var thread = new Thread(() =>
            {
                var form = new Form
                {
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
                Application.Run(form);
                timer.Dispose();
            });
            thread.IsBackground = true;
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
        }
    }
}
