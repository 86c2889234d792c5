// Part of a stand-in for the AntdUI package, written from how 003_RalmeRia uses it.

using System.Drawing;
using System.Windows.Forms;

namespace AntdUI
{
    /// <summary>
    /// Title bar for a borderless window: draws the icon, Text and SubText, and minimise,
    /// maximise and close buttons on the right. Dragging the bar moves the form.
    /// </summary>
    public class WindowBar : Control
    {
        private Point dragStart;
        private Point formStart;
        private bool dragging;
        private int hotButton = -1;

        public WindowBar()
        {
            SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
            SetStyle(ControlStyles.Selectable, false);
            BackColor = Color.White;
        }

        public string SubText
        {
            get => subText;
            set { subText = value; Invalidate(); }
        }

        public bool ShowIcon
        {
            get => showIcon;
            set { showIcon = value; Invalidate(); }
        }

        public bool MinimizeBox
        {
            get => minimizeBox;
            set { minimizeBox = value; Invalidate(); }
        }

        public bool MaximizeBox
        {
            get => maximizeBox;
            set { maximizeBox = value; Invalidate(); }
        }

        /// <summary>Whether the maximise button shows the "restore" glyph.</summary>
        public bool IsMax
        {
            get => isMax;
            set { isMax = value; Invalidate(); }
        }

        private string subText = "";
        private bool showIcon = true;
        private bool minimizeBox = true;
        private bool maximizeBox = true;
        private bool isMax;

        protected override void OnTextChanged(System.EventArgs e)
        {
            base.OnTextChanged(e);
            Invalidate();
        }

        /// <summary>Buttons from the right: 0 close, then maximise and minimise when shown.</summary>
        private Rectangle[] ButtonRects()
        {
            int w = Height * 3 / 2;
            int count = 1 + (MaximizeBox ? 1 : 0) + (MinimizeBox ? 1 : 0);
            var rects = new Rectangle[count];
            for (int i = 0; i < count; i++)
            {
                rects[i] = new Rectangle(Width - w * (i + 1), 0, w, Height);
            }
            return rects;
        }

        private int ButtonAt(Point p)
        {
            Rectangle[] rects = ButtonRects();
            for (int i = 0; i < rects.Length; i++)
            {
                if (rects[i].Contains(p)) return i;
            }
            return -1;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            g.Clear(BackColor);
            int x = 8;
            Form form = FindForm();
            if (ShowIcon && form?.Icon != null)
            {
                int size = Height - 12;
                g.DrawIcon(form.Icon, new Rectangle(x, 6, size, size));
                x += size + 6;
            }
            var flags = TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix;
            using (var bold = new Font(Font, FontStyle.Bold))
            {
                TextRenderer.DrawText(g, Text, bold, new Rectangle(x, 0, Width - x, Height), ForeColor, flags);
                x += TextRenderer.MeasureText(g, Text, bold, Size.Empty, flags).Width + 4;
            }
            if (!string.IsNullOrEmpty(SubText))
            {
                TextRenderer.DrawText(g, SubText, Font, new Rectangle(x, 0, Width - x, Height), Shapes.Hint, flags);
            }

            Rectangle[] rects = ButtonRects();
            for (int i = 0; i < rects.Length; i++)
            {
                Rectangle r = rects[i];
                if (i == hotButton)
                {
                    using (var hot = new SolidBrush(i == 0 ? Color.FromArgb(232, 17, 35) : Color.FromArgb(230, 230, 230)))
                    {
                        g.FillRectangle(hot, r);
                    }
                }
                int c = r.X + r.Width / 2, m = r.Height / 2, s = 5;
                using (var pen = new Pen(i == 0 && i == hotButton ? Color.White : ForeColor))
                {
                    if (i == 0)
                    {
                        g.DrawLine(pen, c - s, m - s, c + s, m + s);
                        g.DrawLine(pen, c - s, m + s, c + s, m - s);
                    }
                    else if (i == 1 && MaximizeBox)
                    {
                        g.DrawRectangle(pen, c - s, m - s, s * 2, s * 2);
                        if (IsMax) g.DrawRectangle(pen, c - s + 2, m - s - 2, s * 2, s * 2);
                    }
                    else
                    {
                        g.DrawLine(pen, c - s, m, c + s, m);
                    }
                }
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
            int hot = ButtonAt(e.Location);
            if (hot != hotButton)
            {
                hotButton = hot;
                Invalidate();
            }
        }

        protected override void OnMouseLeave(System.EventArgs e)
        {
            base.OnMouseLeave(e);
            hotButton = -1;
            Invalidate();
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Form form = FindForm();
            if (e.Button == MouseButtons.Left && form != null && ButtonAt(e.Location) < 0 && form.WindowState == FormWindowState.Normal)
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
            int button = ButtonAt(e.Location);
            if (e.Button != MouseButtons.Left || form == null || button < 0) return;
            if (button == 0)
            {
                form.Close();
            }
            else if (button == 1 && MaximizeBox)
            {
                ToggleMaximized(form);
            }
            else
            {
                form.WindowState = FormWindowState.Minimized;
            }
        }

        protected override void OnDoubleClick(System.EventArgs e)
        {
            base.OnDoubleClick(e);
            Form form = FindForm();
            if (MaximizeBox && form != null) ToggleMaximized(form);
        }

        private void ToggleMaximized(Form form)
        {
            form.WindowState = form.WindowState == FormWindowState.Maximized ? FormWindowState.Normal : FormWindowState.Maximized;
            IsMax = form.WindowState == FormWindowState.Maximized;
        }
    }
}
