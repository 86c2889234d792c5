// Part of a stand-in for the AntdUI package, written from how 003_RalmeRia uses it.

using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace AntdUI
{
    /// <summary>Drawing helpers shared by the controls (not part of the package's surface).</summary>
    internal static class Shapes
    {
        internal static readonly Color Primary = Color.FromArgb(22, 119, 255);
        internal static readonly Color Border = Color.FromArgb(217, 217, 217);
        internal static readonly Color Text = Color.FromArgb(38, 38, 38);
        internal static readonly Color Hint = Color.FromArgb(160, 160, 160);
        internal static readonly Color Disabled = Color.FromArgb(245, 245, 245);

        /// <summary>A rectangle with rounded corners; the radius is capped at half the smaller side.</summary>
        internal static GraphicsPath RoundRect(RectangleF rect, float radius)
        {
            var path = new GraphicsPath();
            float r = Math.Min(radius, Math.Min(rect.Width, rect.Height) / 2f);
            if (r <= 0)
            {
                path.AddRectangle(rect);
                return path;
            }
            float d = r * 2;
            path.AddArc(rect.X, rect.Y, d, d, 180, 90);
            path.AddArc(rect.Right - d, rect.Y, d, d, 270, 90);
            path.AddArc(rect.Right - d, rect.Bottom - d, d, d, 0, 90);
            path.AddArc(rect.X, rect.Bottom - d, d, d, 90, 90);
            path.CloseFigure();
            return path;
        }

        /// <summary>Fills a rounded box and draws its one-pixel outline.</summary>
        internal static void Box(Graphics g, Rectangle bounds, int radius, Color fill, Color border)
        {
            g.SmoothingMode = SmoothingMode.AntiAlias;
            var rect = new RectangleF(0.5f, 0.5f, bounds.Width - 1.5f, bounds.Height - 1.5f);
            using (var path = RoundRect(rect, radius))
            using (var brush = new SolidBrush(fill))
            using (var pen = new Pen(border))
            {
                g.FillPath(brush, path);
                g.DrawPath(pen, path);
            }
        }
    }
}
