// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// The fill, font and border settings of a range. Each reads the setting shared by all the
// range's cells (null when they differ) and writes it to all of them.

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
            set { range.SetFormat(FormatKeys.InteriorColor, ToNumber(value)); }
        }

        internal static object ToNumber(object value)
        {
            return CellValues.IsMissing(value) ? null : (object)Convert.ToDouble(value);
        }
    }

    /// <summary>The font of a range's cells.</summary>
    public sealed class Font
    {
        private readonly Range range;

        internal Font(Range range)
        {
            this.range = range;
        }

        /// <summary>The font name; "Calibri" unless set.</summary>
        public object Name
        {
            get { return range.GetFormat(FormatKeys.FontName, "Calibri"); }
            set { range.SetFormat(FormatKeys.FontName, CellValues.IsMissing(value) ? null : Convert.ToString(value)); }
        }

        /// <summary>The size in points; 11 unless set.</summary>
        public object Size
        {
            get { return range.GetFormat(FormatKeys.FontSize, 11.0); }
            set { range.SetFormat(FormatKeys.FontSize, Interior.ToNumber(value)); }
        }

        public object Bold
        {
            get { return range.GetFormat(FormatKeys.FontBold, false); }
            set { range.SetFormat(FormatKeys.FontBold, CellValues.IsMissing(value) ? null : (object)Convert.ToBoolean(value)); }
        }

        public object Italic
        {
            get { return range.GetFormat(FormatKeys.FontItalic, false); }
            set { range.SetFormat(FormatKeys.FontItalic, CellValues.IsMissing(value) ? null : (object)Convert.ToBoolean(value)); }
        }

        /// <summary>The text colour as an RGB number; black (0) unless set.</summary>
        public object Color
        {
            get { return range.GetFormat(FormatKeys.FontColor, 0.0); }
            set { range.SetFormat(FormatKeys.FontColor, Interior.ToNumber(value)); }
        }
    }

    /// <summary>
    /// The borders of a range's cells, all edges at once. The settings are stored as given and
    /// read back; null means none was set.
    /// </summary>
    public sealed class Borders
    {
        private readonly Range range;

        internal Borders(Range range)
        {
            this.range = range;
        }

        public object LineStyle
        {
            get { return range.GetFormat(FormatKeys.BorderLineStyle, null); }
            set { range.SetFormat(FormatKeys.BorderLineStyle, CellValues.IsMissing(value) ? null : value); }
        }

        public object Weight
        {
            get { return range.GetFormat(FormatKeys.BorderWeight, null); }
            set { range.SetFormat(FormatKeys.BorderWeight, CellValues.IsMissing(value) ? null : value); }
        }

        /// <summary>The border colour as an RGB number.</summary>
        public object Color
        {
            get { return range.GetFormat(FormatKeys.BorderColor, null); }
            set { range.SetFormat(FormatKeys.BorderColor, Interior.ToNumber(value)); }
        }
    }
}
