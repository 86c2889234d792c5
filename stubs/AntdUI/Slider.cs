// Part of a stand-in for the AntdUI package, written from how 003_RalmeRia uses it.

using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace AntdUI
{
    /// <summary>A tick mark on a Slider.</summary>
    public class SliderMarkItem
    {
        public int Value { get; set; }
    }

    /// <summary>
    /// A horizontal slider from MinValue to MaxValue. Dragging (or the arrow keys) moves the
    /// thumb; with Dots set and Marks present the value snaps to the nearest mark.
    /// ShowValue shows the value in a tooltip while dragging.
    /// </summary>
    public class Slider : Control
    {
        private readonly ToolTip tip = new ToolTip();
        private bool hover;
        private bool dragging;

        public Slider()
        {
            SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.SupportsTransparentBackColor, true);
            BackColor = Color.Transparent;
        }

        /// <summary>Raised with the new value whenever Value changes.</summary>
        public event EventHandler<IntEventArgs> ValueChanged;

        public int Value
        {
            get => value;
            set
            {
                int clamped = Math.Max(MinValue, Math.Min(MaxValue, value));
                if (clamped == this.value) return;
                this.value = clamped;
                Invalidate();
                ValueChanged?.Invoke(this, new IntEventArgs(clamped));
            }
        }

        public int MinValue
        {
            get => minValue;
            set { minValue = value; Invalidate(); }
        }

        public int MaxValue
        {
            get => maxValue;
            set { maxValue = value; Invalidate(); }
        }

        public List<SliderMarkItem> Marks { get; } = new List<SliderMarkItem>();

        /// <summary>When true and Marks is not empty, the value can only be a mark.</summary>
        public bool Dots
        {
            get => dots;
            set { dots = value; Invalidate(); }
        }

        /// <summary>Thickness of the track.</summary>
        public int LineSize
        {
            get => lineSize;
            set { lineSize = value; Invalidate(); }
        }

        /// <summary>Colour of the filled track while the mouse is over the slider.</summary>
        public Color FillHover
        {
            get => fillHover;
            set { fillHover = value; Invalidate(); }
        }

        public bool ShowValue { get; set; }

        private int value;
        private int minValue;
        private int maxValue = 100;
        private bool dots;
        private int lineSize = 4;
        private Color fillHover = Shapes.Primary;

        private int Margin2 => Height / 2;

        private float XOf(int v)
        {
            int range = Math.Max(1, MaxValue - MinValue);
            return Margin2 + (Width - 2f * Margin2) * (Math.Max(MinValue, Math.Min(MaxValue, v)) - MinValue) / range;
        }

        private int ValueAt(int x)
        {
            float share = (x - Margin2) / Math.Max(1f, Width - 2f * Margin2);
            int v = MinValue + (int)Math.Round(share * (MaxValue - MinValue));
            if (Dots && Marks.Count > 0)
            {
                int best = Marks[0].Value;
                foreach (SliderMarkItem mark in Marks)
                {
                    if (Math.Abs(mark.Value - v) < Math.Abs(best - v)) best = mark.Value;
                }
                v = best;
            }
            return v;
        }

        private void MoveTo(int x)
        {
            Value = ValueAt(x);
            if (ShowValue) tip.Show(Value.ToString(), this, (int)XOf(Value), -24, 1000);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) tip.Dispose();
            base.Dispose(disposing);
        }

        protected override void OnMouseEnter(EventArgs e) { base.OnMouseEnter(e); hover = true; Invalidate(); }
        protected override void OnMouseLeave(EventArgs e) { base.OnMouseLeave(e); hover = false; Invalidate(); }
        protected override void OnEnabledChanged(EventArgs e) { base.OnEnabledChanged(e); Invalidate(); }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button != MouseButtons.Left) return;
            Focus();
            dragging = true;
            MoveTo(e.X);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (dragging) MoveTo(e.X);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            dragging = false;
        }

        protected override bool IsInputKey(Keys keyData)
        {
            return keyData == Keys.Left || keyData == Keys.Right || base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            int step = e.KeyCode == Keys.Right ? 1 : e.KeyCode == Keys.Left ? -1 : 0;
            if (step == 0) return;
            int next = Value + step;
            if (Dots && Marks.Count > 0)
            {
                next = Value;
                foreach (SliderMarkItem mark in Marks)
                {
                    bool ahead = step > 0 ? mark.Value > Value : mark.Value < Value;
                    if (ahead && (next == Value || Math.Abs(mark.Value - Value) < Math.Abs(next - Value))) next = mark.Value;
                }
            }
            Value = next;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            g.SmoothingMode = SmoothingMode.AntiAlias;
            float cy = Height / 2f;
            float x = XOf(Value);
            Color fillColor = !Enabled ? Shapes.Hint : hover ? FillHover : Color.FromArgb(105, 177, 255);
            using (var track = new Pen(Color.FromArgb(225, 225, 225), LineSize))
            using (var filled = new Pen(fillColor, LineSize))
            {
                g.DrawLine(track, Margin2, cy, Width - Margin2, cy);
                g.DrawLine(filled, Margin2, cy, x, cy);
            }
            using (var markBack = new SolidBrush(Color.White))
            using (var markPen = new Pen(Shapes.Border, 1.5f))
            using (var markDone = new Pen(fillColor, 1.5f))
            {
                float d = LineSize + 4;
                foreach (SliderMarkItem mark in Marks)
                {
                    float mx = XOf(mark.Value);
                    var dot = new RectangleF(mx - d / 2, cy - d / 2, d, d);
                    g.FillEllipse(markBack, dot);
                    g.DrawEllipse(mark.Value <= Value ? markDone : markPen, dot);
                }
            }
            float t = Math.Min(Height - 4, 14);
            using (var thumbBack = new SolidBrush(Color.White))
            using (var thumbPen = new Pen(fillColor, 2f))
            {
                var thumb = new RectangleF(x - t / 2, cy - t / 2, t, t);
                g.FillEllipse(thumbBack, thumb);
                g.DrawEllipse(thumbPen, thumb);
            }
        }
    }
}
