// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// A rectangle of cells and the A1-style references that name one.

using System;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>A rectangle of cells, with 1-based, inclusive bounds.</summary>
    internal struct CellArea
    {
        /// <summary>Rows in a worksheet.</summary>
        public const int MaxRows = 1048576;

        /// <summary>Columns in a worksheet.</summary>
        public const int MaxColumns = 16384;

        public readonly int Top;
        public readonly int Left;
        public readonly int Bottom;
        public readonly int Right;

        public CellArea(int top, int left, int bottom, int right)
        {
            Top = Math.Min(top, bottom);
            Bottom = Math.Max(top, bottom);
            Left = Math.Min(left, right);
            Right = Math.Max(left, right);
            if (Top < 1 || Bottom > MaxRows || Left < 1 || Right > MaxColumns)
            {
                throw new ArgumentOutOfRangeException(null, "The cells lie outside the worksheet.");
            }
        }

        public static CellArea Cell(int row, int column)
        {
            return new CellArea(row, column, row, column);
        }

        public static CellArea WholeSheet
        {
            get { return new CellArea(1, 1, MaxRows, MaxColumns); }
        }

        public int RowCount
        {
            get { return Bottom - Top + 1; }
        }

        public int ColumnCount
        {
            get { return Right - Left + 1; }
        }

        public long CellCount
        {
            get { return (long)RowCount * ColumnCount; }
        }

        /// <summary>True when the area spans every column, as entire rows do.</summary>
        public bool IsEntireRows
        {
            get { return Left == 1 && Right == MaxColumns; }
        }

        public bool Contains(int row, int column)
        {
            return row >= Top && row <= Bottom && column >= Left && column <= Right;
        }

        /// <summary>The smallest area that holds both areas.</summary>
        public CellArea Union(CellArea other)
        {
            return new CellArea(Math.Min(Top, other.Top), Math.Min(Left, other.Left),
                Math.Max(Bottom, other.Bottom), Math.Max(Right, other.Right));
        }

        /// <summary>The A1-style address without "$" signs: "A1" or "A1:C3".</summary>
        public string ToAddress()
        {
            string first = ColumnName(Left) + Top;
            if (Top == Bottom && Left == Right)
            {
                return first;
            }
            return first + ":" + ColumnName(Right) + Bottom;
        }

        /// <summary>The letters of a column: 1 is "A", 28 is "AB".</summary>
        public static string ColumnName(int column)
        {
            var name = new StringBuilder();
            while (column > 0)
            {
                int digit = (column - 1) % 26;
                name.Insert(0, (char)('A' + digit));
                column = (column - 1) / 26;
            }
            return name.ToString();
        }

        /// <summary>The number of a column given by its letters, or 0 when they are not letters.</summary>
        public static int ColumnNumber(string letters)
        {
            int number = 0;
            foreach (char ch in letters.ToUpperInvariant())
            {
                if (ch < 'A' || ch > 'Z')
                {
                    return 0;
                }
                number = number * 26 + (ch - 'A' + 1);
                if (number > MaxColumns)
                {
                    return 0;
                }
            }
            return number;
        }

        private static readonly Regex CellPart = new Regex(@"^\$?([A-Za-z]{1,3})\$?([0-9]{1,7})$");

        /// <summary>
        /// Reads a reference: "A1", "$A$1" or "A1:C3".
        /// Returns false for anything else, including parts outside the worksheet.
        /// </summary>
        public static bool TryParse(string text, out CellArea area)
        {
            area = default(CellArea);
            if (text == null)
            {
                return false;
            }
            string[] parts = text.Trim().Split(':');
            if (parts.Length == 1)
            {
                int row, column;
                if (!TryParseCell(parts[0], out row, out column))
                {
                    return false;
                }
                area = Cell(row, column);
                return true;
            }
            if (parts.Length != 2)
            {
                return false;
            }
            int r1, c1, r2, c2;
            if (TryParseCell(parts[0], out r1, out c1) && TryParseCell(parts[1], out r2, out c2))
            {
                area = new CellArea(r1, c1, r2, c2);
                return true;
            }
            return false;
        }

        private static bool TryParseCell(string text, out int row, out int column)
        {
            row = 0;
            column = 0;
            Match match = CellPart.Match(text.Trim());
            return match.Success
                && TryColumn(match.Groups[1].Value, out column)
                && TryRow(match.Groups[2].Value, out row);
        }

        private static bool TryColumn(string letters, out int column)
        {
            column = ColumnNumber(letters);
            return column >= 1;
        }

        private static bool TryRow(string digits, out int row)
        {
            return int.TryParse(digits, NumberStyles.None, CultureInfo.InvariantCulture, out row)
                && row >= 1 && row <= MaxRows;
        }
    }
}
