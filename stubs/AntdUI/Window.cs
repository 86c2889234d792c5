// Part of a stand-in for the AntdUI package, written from how 003_RalmeRia uses it.

using System.Drawing;
using System.Windows.Forms;

namespace AntdUI
{
    /// <summary>
    /// A borderless form: its title bar is a WindowBar placed by the designer.
    /// When Resizable is true, the edges of the window resize it.
    /// </summary>
    public class Window : BaseForm
    {
        private const int WM_NCHITTEST = 0x84;
        private const int HTCLIENT = 1;
        private const int Grip = 6;

        public Window()
        {
            FormBorderStyle = FormBorderStyle.None;
        }

        /// <summary>Whether the user can resize the window by dragging its edges.</summary>
        public bool Resizable { get; set; } = true;

        /// <summary>Colour mode; Light gives a white background.</summary>
        public TAMode? Mode
        {
            get => mode;
            set
            {
                mode = value;
                if (value == TAMode.Light)
                {
                    BackColor = Color.White;
                }
            }
        }

        private TAMode? mode;

        protected override void WndProc(ref Message m)
        {
            base.WndProc(ref m);
            if (m.Msg == WM_NCHITTEST && Resizable && WindowState == FormWindowState.Normal && (int)m.Result == HTCLIENT)
            {
                Point p = PointToClient(Cursor.Position);
                int hit = EdgeHit(p);
                if (hit != 0)
                {
                    m.Result = (System.IntPtr)hit;
                }
            }
        }

        /// <summary>The Win32 hit-test code for a point near an edge, or 0 inside the window.</summary>
        private int EdgeHit(Point p)
        {
            bool left = p.X < Grip, right = p.X >= ClientSize.Width - Grip;
            bool top = p.Y < Grip, bottom = p.Y >= ClientSize.Height - Grip;
            if (top && left) return 13;      // HTTOPLEFT
            if (top && right) return 14;     // HTTOPRIGHT
            if (bottom && left) return 16;   // HTBOTTOMLEFT
            if (bottom && right) return 17;  // HTBOTTOMRIGHT
            if (left) return 10;             // HTLEFT
            if (right) return 11;            // HTRIGHT
            if (top) return 12;              // HTTOP
            if (bottom) return 15;           // HTBOTTOM
            return 0;
        }
    }
}
