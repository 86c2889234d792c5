// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// The fill of a range. It reads the setting shared by all the range's cells (null when they
// differ) and writes it to all of them.

using System;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>The fill of a range's cells.</summary>
    public sealed class Interior
    {
        /// <summary>What an unfilled cell's colour reads as: white, RGB(255, 255, 255).</summary>
        private const double White = 16777215;

        private readonly Range range;

        internal Interior(Range range)
        {
            this.range = range;
        }

        /// <summary>The fill colour as an RGB number (red in the low byte), read as a Double.</summary>
        public object Color
        {
            get { return range.GetFormat(FormatKeys.InteriorColor, White); }
            set { range.SetFormat(FormatKeys.InteriorColor, Convert.ToDouble(value)); }
        }
    }
}
