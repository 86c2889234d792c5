// Part of a stand-in for the AntdUI package, written from how 003_RalmeRia uses it.

using System;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Drawing;
using System.Windows.Forms;

namespace AntdUI
{
    /// <summary>
    /// A drop-down list: shows Text in a rounded box and, when clicked, lists its Items in a
    /// menu. Picking an item (or setting SelectedIndex) sets Text and raises
    /// SelectedIndexChanged and then SelectedValueChanged. Text may also be set freely.
    /// </summary>
    public class Select : Control
    {
        private int selectedIndex = -1;
        private bool hover;

        public Select()
        {
            SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            BackColor = Color.White;
            Items.CollectionChanged += ItemsChanged;
        }

        /// <summary>Raised with the new index when the selection changes.</summary>
        public event EventHandler<IntEventArgs> SelectedIndexChanged;

        /// <summary>Raised with the newly selected item (null when none) when the selection changes.</summary>
        public event EventHandler<ObjectNEventArgs> SelectedValueChanged;

        public ObservableCollection<object> Items { get; } = new ObservableCollection<object>();

        public int Radius
        {
            get => radius;
            set { radius = value; Invalidate(); }
        }

        private int radius = 6;

        /// <summary>Index of the selected item, or -1.</summary>
        public int SelectedIndex
        {
            get => selectedIndex;
            set
            {
                if (value < -1 || value >= Items.Count) throw new ArgumentOutOfRangeException(nameof(value));
                if (value == selectedIndex) return;
                selectedIndex = value;
                Text = value < 0 ? "" : Convert.ToString(Items[value]);
                SelectedIndexChanged?.Invoke(this, new IntEventArgs(value));
                SelectedValueChanged?.Invoke(this, new ObjectNEventArgs(SelectedValue));
            }
        }

        /// <summary>The selected item, or null.</summary>
        public object SelectedValue => selectedIndex < 0 ? null : Items[selectedIndex];

        /// <summary>The selection is cleared when its item is no longer at its index.</summary>
        private void ItemsChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            if (selectedIndex < 0) return;
            if (e.Action == NotifyCollectionChangedAction.Add && e.NewStartingIndex > selectedIndex)
            {
                return;
            }
            selectedIndex = -1;
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            Invalidate();
        }

        protected override void OnEnabledChanged(EventArgs e)
        {
            base.OnEnabledChanged(e);
            Invalidate();
        }

        protected override void OnMouseEnter(EventArgs e) { base.OnMouseEnter(e); hover = true; Invalidate(); }
        protected override void OnMouseLeave(EventArgs e) { base.OnMouseLeave(e); hover = false; Invalidate(); }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Focus();
            if (e.Button == MouseButtons.Left) ShowList();
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.KeyCode == Keys.Space || e.KeyCode == Keys.Enter || e.KeyCode == Keys.Down) ShowList();
        }

        private void ShowList()
        {
            if (Items.Count == 0) return;
            var menu = new ContextMenuStrip { Font = Font, ShowCheckMargin = true, ShowImageMargin = false, MinimumSize = new Size(Width, 0) };
            for (int i = 0; i < Items.Count; i++)
            {
                int index = i;
                var item = new ToolStripMenuItem(Convert.ToString(Items[i])) { Checked = i == selectedIndex };
                item.Click += (s, e) => SelectedIndex = index;
                menu.Items.Add(item);
            }
            menu.Closed += (s, e) => BeginInvoke(new Action(menu.Dispose));
            menu.Show(this, new Point(0, Height));
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            g.Clear(Parent?.BackColor ?? SystemColors.Control);
            Color border = Focused || hover ? Shapes.Primary : Shapes.Border;
            Shapes.Box(g, ClientRectangle, Radius, Enabled ? BackColor : Shapes.Disabled, border);
            int arrow = Height;
            var rect = new Rectangle(8, 0, Math.Max(0, Width - 8 - arrow), Height);
            TextRenderer.DrawText(g, Text, Font, rect, Enabled ? Shapes.Text : Shapes.Hint,
                TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix);
            int cx = Width - arrow / 2, cy = Height / 2;
            using (var brush = new SolidBrush(Shapes.Hint))
            {
                g.FillPolygon(brush, new[] { new Point(cx - 4, cy - 2), new Point(cx + 4, cy - 2), new Point(cx, cy + 3) });
            }
        }
    }
}
