// Part of a stand-in for the AntdUI package, written from how 003_RalmeRia uses it.

using System.Drawing;
using System.Windows.Forms;

namespace AntdUI
{
    /// <summary>
    /// Title bar for a borderless window: draws Text and a close button on the right.
    /// Dragging the bar moves the form.
    /// </summary>
    public class WindowBar : Control
    {
        private Point dragStart;
        private Point formStart;
        private bool dragging;
        private bool hotClose;

        public WindowBar()
        {
            SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
            SetStyle(ControlStyles.Selectable, false);
            BackColor = Color.White;
        }

        // Kept for the designer: every window that is started turns off the icon and the
        // minimise and maximise buttons and gives no SubText, so these are not drawn.
        public string SubText { get; set; }
        public bool ShowIcon { get; set; }
        public bool MinimizeBox { get; set; }
        public bool MaximizeBox { get; set; }
        public bool IsMax { get; set; }

        private Rectangle CloseRect => new Rectangle(Width - Height * 3 / 2, 0, Height * 3 / 2, Height);

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            g.Clear(BackColor);
            var flags = TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix;
            using (var bold = new Font(Font, FontStyle.Bold))
            {
                TextRenderer.DrawText(g, Text, bold, new Rectangle(8, 0, Width - 8, Height), ForeColor, flags);
            }

            Rectangle r = CloseRect;
            if (hotClose)
            {
                using (var hot = new SolidBrush(Color.FromArgb(232, 17, 35)))
                {
                    g.FillRectangle(hot, r);
                }
            }
            int c = r.X + r.Width / 2, m = r.Height / 2, s = 5;
            using (var pen = new Pen(hotClose ? Color.White : ForeColor))
            {
                g.DrawLine(pen, c - s, m - s, c + s, m + s);
                g.DrawLine(pen, c - s, m + s, c + s, m - s);
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (dragging)
            {
                Form form = FindForm();
                Point now = Cursor.Position;
                if (form != null) form.Location = new Point(formStart.X + now.X - dragStart.X, formStart.Y + now.Y - dragStart.Y);
                return;
            }
            bool hot = CloseRect.Contains(e.Location);
            if (hot != hotClose)
            {
                hotClose = hot;
                Invalidate();
            }
        }

        protected override void OnMouseLeave(System.EventArgs e)
        {
            base.OnMouseLeave(e);
            hotClose = false;
            Invalidate();
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Form form = FindForm();
            if (e.Button == MouseButtons.Left && form != null && !CloseRect.Contains(e.Location) && form.WindowState == FormWindowState.Normal)
            {
                dragging = true;
                dragStart = Cursor.Position;
                formStart = form.Location;
            }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            dragging = false;
            Form form = FindForm();
            if (e.Button == MouseButtons.Left && form != null && CloseRect.Contains(e.Location)) form.Close();
        }
    }
}
