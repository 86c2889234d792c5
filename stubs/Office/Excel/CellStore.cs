// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// The in-memory contents of one worksheet: cell values, formats and column widths.

using System;
using System.Collections.Generic;
using System.Linq;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>One stored cell. A cell that holds nothing is removed from the store.</summary>
    internal sealed class Cell
    {
        /// <summary>A string, double, DateTime or Boolean; null when empty.</summary>
        public object Value;

        /// <summary>Formats set on this cell, by <see cref="FormatKeys"/> name; null when none.</summary>
        public Dictionary<string, object> Formats;

        public bool HasContent
        {
            get { return Value != null; }
        }

        public bool IsBlank
        {
            get { return !HasContent && (Formats == null || Formats.Count == 0); }
        }

        public Cell Clone()
        {
            return new Cell
            {
                Value = Value,
                Formats = Formats == null ? null : new Dictionary<string, object>(Formats)
            };
        }
    }

    /// <summary>The names under which cell, row and column formats are stored.</summary>
    internal static class FormatKeys
    {
        public const string NumberFormat = "NumberFormat";
        public const string HorizontalAlignment = "HorizontalAlignment";
        public const string InteriorColor = "Interior.Color";
    }

    /// <summary>Cells taken by a copy, kept until they are pasted.</summary>
    internal sealed class CopiedCells
    {
        public int RowCount;
        public int ColumnCount;

        /// <summary>Cells by offset from the copied area's top-left corner.</summary>
        public readonly List<KeyValuePair<long, Cell>> Cells = new List<KeyValuePair<long, Cell>>();

        /// <summary>Row formats by row offset, when entire rows were copied.</summary>
        public Dictionary<int, Dictionary<string, object>> RowFormats;

        /// <summary>Column formats by column offset, when entire columns were copied.</summary>
        public Dictionary<int, Dictionary<string, object>> ColumnFormats;

        /// <summary>Column widths by column offset, when entire columns were copied.</summary>
        public Dictionary<int, double> ColumnWidths;
    }

    /// <summary>
    /// The contents of a worksheet. Only cells that hold something are stored. A format given to
    /// entire rows or columns is kept once per row or column, as a spreadsheet does, so formatting
    /// a whole column does not create a million cells. A cell's own format wins over its row's,
    /// and its row's over its column's.
    /// </summary>
    internal sealed class CellStore
    {
        /// <summary>The width of a column no one has sized, in characters.</summary>
        public const double DefaultColumnWidth = 8.43;

        /// <summary>The height of every row, in points.</summary>
        public const double RowHeightPoints = 15;

        private readonly object sync = new object();
        private readonly Dictionary<long, Cell> cells = new Dictionary<long, Cell>();
        private readonly Dictionary<int, Dictionary<string, object>> rowFormats = new Dictionary<int, Dictionary<string, object>>();
        private readonly Dictionary<int, Dictionary<string, object>> columnFormats = new Dictionary<int, Dictionary<string, object>>();
        private readonly Dictionary<int, double> columnWidths = new Dictionary<int, double>();
        private double standardWidth = DefaultColumnWidth;

        /// <summary>Held while the store changes, and by readers on other threads.</summary>
        public object SyncRoot
        {
            get { return sync; }
        }

        public static long Key(int row, int column)
        {
            return ((long)row << 16) | (uint)column;
        }

        public static int RowOf(long key)
        {
            return (int)(key >> 16);
        }

        public static int ColumnOf(long key)
        {
            return (int)(key & 0xFFFF);
        }

        public Cell Find(int row, int column)
        {
            Cell cell;
            cells.TryGetValue(Key(row, column), out cell);
            return cell;
        }

        public bool HasContent(int row, int column)
        {
            Cell cell = Find(row, column);
            return cell != null && cell.HasContent;
        }

        /// <summary>Stores a value for a cell; null empties it but keeps formats.</summary>
        public void SetContent(int row, int column, object value)
        {
            lock (sync)
            {
                long key = Key(row, column);
                Cell cell;
                if (!cells.TryGetValue(key, out cell))
                {
                    if (value == null)
                    {
                        return;
                    }
                    cell = new Cell();
                    cells[key] = cell;
                }
                cell.Value = value;
                if (cell.IsBlank)
                {
                    cells.Remove(key);
                }
            }
        }

        /// <summary>Stored cells inside an area, as (key, cell) pairs, in no particular order.</summary>
        public List<KeyValuePair<long, Cell>> CellsIn(CellArea area)
        {
            var found = new List<KeyValuePair<long, Cell>>();
            if (area.CellCount <= cells.Count)
            {
                for (int row = area.Top; row <= area.Bottom; row++)
                {
                    for (int column = area.Left; column <= area.Right; column++)
                    {
                        long key = Key(row, column);
                        Cell cell;
                        if (cells.TryGetValue(key, out cell))
                        {
                            found.Add(new KeyValuePair<long, Cell>(key, cell));
                        }
                    }
                }
            }
            else
            {
                foreach (KeyValuePair<long, Cell> pair in cells)
                {
                    if (area.Contains(RowOf(pair.Key), ColumnOf(pair.Key)))
                    {
                        found.Add(pair);
                    }
                }
            }
            return found;
        }

        /// <summary>The area from the first to the last stored cell, or null when none is stored.</summary>
        public CellArea? UsedArea()
        {
            if (cells.Count == 0)
            {
                return null;
            }
            int top = int.MaxValue, left = int.MaxValue, bottom = 0, right = 0;
            foreach (long key in cells.Keys)
            {
                int row = RowOf(key), column = ColumnOf(key);
                top = Math.Min(top, row);
                bottom = Math.Max(bottom, row);
                left = Math.Min(left, column);
                right = Math.Max(right, column);
            }
            return new CellArea(top, left, bottom, right);
        }

        /// <summary>The lowest row above <paramref name="belowRow"/> with content in a column, or 0.</summary>
        public int LastContentRowAbove(int column, int belowRow)
        {
            int found = 0;
            foreach (KeyValuePair<long, Cell> pair in cells)
            {
                int row = RowOf(pair.Key);
                if (ColumnOf(pair.Key) == column && row < belowRow && row > found && pair.Value.HasContent)
                {
                    found = row;
                }
            }
            return found;
        }

        /// <summary>Removes values inside an area, keeping formats.</summary>
        public void ClearContents(CellArea area)
        {
            lock (sync)
            {
                foreach (KeyValuePair<long, Cell> pair in CellsIn(area))
                {
                    pair.Value.Value = null;
                    if (pair.Value.IsBlank)
                    {
                        cells.Remove(pair.Key);
                    }
                }
            }
        }

        // ---- Formats ----

        /// <summary>A cell's format under a key, looking at the cell, then its row, then its column.</summary>
        public object GetFormat(int row, int column, string key)
        {
            object value;
            Cell cell = Find(row, column);
            if (cell != null && cell.Formats != null && cell.Formats.TryGetValue(key, out value))
            {
                return value;
            }
            Dictionary<string, object> formats;
            if (rowFormats.TryGetValue(row, out formats) && formats.TryGetValue(key, out value))
            {
                return value;
            }
            if (columnFormats.TryGetValue(column, out formats) && formats.TryGetValue(key, out value))
            {
                return value;
            }
            return null;
        }

        /// <summary>
        /// The format shared by every cell of an area, the fallback when none is set, or null when
        /// the cells differ.
        /// </summary>
        public object GetCommonFormat(CellArea area, string key, object fallback)
        {
            bool first = true;
            object common = null;
            for (int row = area.Top; row <= area.Bottom; row++)
            {
                for (int column = area.Left; column <= area.Right; column++)
                {
                    object value = GetFormat(row, column, key) ?? fallback;
                    if (first)
                    {
                        common = value;
                        first = false;
                    }
                    else if (!Equals(common, value))
                    {
                        return null;
                    }
                }
            }
            return common;
        }

        /// <summary>Gives every cell of an area a format; null removes it.</summary>
        public void SetFormat(CellArea area, string key, object value)
        {
            lock (sync)
            {
                if (area.IsEntireRows)
                {
                    for (int row = area.Top; row <= area.Bottom; row++)
                    {
                        SetLineFormat(rowFormats, row, key, value);
                    }
                    if (area.IsEntireColumns)
                    {
                        columnFormats.Clear();
                    }
                    RemoveCellFormats(area, key);
                    return;
                }
                if (area.IsEntireColumns)
                {
                    for (int column = area.Left; column <= area.Right; column++)
                    {
                        SetLineFormat(columnFormats, column, key, value);
                    }
                    RemoveCellFormats(area, key);
                    // A formatted row would hide the new column format where they cross, so the
                    // crossing cells get the new format of their own.
                    foreach (KeyValuePair<int, Dictionary<string, object>> row in rowFormats.ToList())
                    {
                        if (row.Value.ContainsKey(key))
                        {
                            for (int column = area.Left; column <= area.Right; column++)
                            {
                                SetCellFormat(row.Key, column, key, value);
                            }
                        }
                    }
                    return;
                }
                for (int row = area.Top; row <= area.Bottom; row++)
                {
                    for (int column = area.Left; column <= area.Right; column++)
                    {
                        SetCellFormat(row, column, key, value);
                    }
                }
            }
        }

        private static void SetLineFormat(Dictionary<int, Dictionary<string, object>> lines, int index, string key, object value)
        {
            Dictionary<string, object> formats;
            if (!lines.TryGetValue(index, out formats))
            {
                if (value == null)
                {
                    return;
                }
                formats = new Dictionary<string, object>();
                lines[index] = formats;
            }
            if (value == null)
            {
                formats.Remove(key);
                if (formats.Count == 0)
                {
                    lines.Remove(index);
                }
            }
            else
            {
                formats[key] = value;
            }
        }

        private void SetCellFormat(int row, int column, string key, object value)
        {
            long cellKey = Key(row, column);
            Cell cell;
            if (!cells.TryGetValue(cellKey, out cell))
            {
                if (value == null)
                {
                    return;
                }
                cell = new Cell();
                cells[cellKey] = cell;
            }
            if (cell.Formats == null)
            {
                cell.Formats = new Dictionary<string, object>();
            }
            if (value == null)
            {
                cell.Formats.Remove(key);
                if (cell.IsBlank)
                {
                    cells.Remove(cellKey);
                }
            }
            else
            {
                cell.Formats[key] = value;
            }
        }

        private void RemoveCellFormats(CellArea area, string key)
        {
            foreach (KeyValuePair<long, Cell> pair in CellsIn(area))
            {
                if (pair.Value.Formats != null && pair.Value.Formats.Remove(key) && pair.Value.IsBlank)
                {
                    cells.Remove(pair.Key);
                }
            }
        }

        // ---- Column widths and geometry ----

        /// <summary>A column's width in characters.</summary>
        public double GetColumnWidth(int column)
        {
            double width;
            return columnWidths.TryGetValue(column, out width) ? width : standardWidth;
        }

        public void SetColumnWidth(CellArea area, double width)
        {
            lock (sync)
            {
                if (area.Left == 1 && area.Right == CellArea.MaxColumns)
                {
                    columnWidths.Clear();
                    standardWidth = width;
                    return;
                }
                for (int column = area.Left; column <= area.Right; column++)
                {
                    columnWidths[column] = width;
                }
            }
        }

        /// <summary>Gives a column the standard width again.</summary>
        public void ResetColumnWidth(int column)
        {
            lock (sync)
            {
                columnWidths.Remove(column);
            }
        }

        /// <summary>A width in characters as points: 7 pixels a character and 5 of padding, at 96 dpi.</summary>
        public static double WidthToPoints(double characters)
        {
            return characters <= 0 ? 0 : (characters * 7 + 5) * 0.75;
        }

        /// <summary>The distance in points from the sheet's left edge to a column's left edge.</summary>
        public double ColumnLeft(int column)
        {
            double standard = WidthToPoints(standardWidth);
            double left = (column - 1) * standard;
            foreach (KeyValuePair<int, double> width in columnWidths)
            {
                if (width.Key < column)
                {
                    left += WidthToPoints(width.Value) - standard;
                }
            }
            return left;
        }

        /// <summary>The column whose span holds a distance in points from the left edge, or 0.</summary>
        public int ColumnAt(double points)
        {
            double left = 0;
            for (int column = 1; column <= CellArea.MaxColumns; column++)
            {
                left += WidthToPoints(GetColumnWidth(column));
                if (points < left)
                {
                    return column;
                }
            }
            return 0;
        }

        // ---- Deleting cells ----

        /// <summary>
        /// Deletes <paramref name="count"/> rows of the columns <paramref name="left"/> to
        /// <paramref name="right"/> from <paramref name="top"/> down: the cells below move up. When
        /// the band spans every column, row formats move too.
        /// </summary>
        public void RemoveRows(int left, int right, int top, int count)
        {
            lock (sync)
            {
                Func<int, int> move = row => row < top + count ? 0 : row - count;
                MoveCells(new CellArea(top, left, CellArea.MaxRows, right), key => Key(move(RowOf(key)), ColumnOf(key)));
                if (left == 1 && right == CellArea.MaxColumns)
                {
                    MoveLines(rowFormats, top, move);
                }
            }
        }

        /// <summary>The same as <see cref="RemoveRows"/>, sideways: the cells to the right move left.</summary>
        public void RemoveColumns(int top, int bottom, int left, int count)
        {
            lock (sync)
            {
                Func<int, int> move = column => column < left + count ? 0 : column - count;
                MoveCells(new CellArea(top, left, bottom, CellArea.MaxColumns), key => Key(RowOf(key), move(ColumnOf(key))));
                if (top == 1 && bottom == CellArea.MaxRows)
                {
                    MoveLines(columnFormats, left, move);
                    MoveLines(columnWidths, left, move);
                }
            }
        }

        /// <summary>Moves the cells of a band to new keys; a cell whose new key has row or column 0 is lost.</summary>
        private void MoveCells(CellArea band, Func<long, long> newKey)
        {
            List<KeyValuePair<long, Cell>> moving = CellsIn(band);
            foreach (KeyValuePair<long, Cell> pair in moving)
            {
                cells.Remove(pair.Key);
            }
            foreach (KeyValuePair<long, Cell> pair in moving)
            {
                long key = newKey(pair.Key);
                if (RowOf(key) >= 1 && ColumnOf(key) >= 1)
                {
                    cells[key] = pair.Value;
                }
            }
        }

        private static void MoveLines<T>(Dictionary<int, T> lines, int from, Func<int, int> move)
        {
            var moving = lines.Where(pair => pair.Key >= from).ToList();
            foreach (KeyValuePair<int, T> pair in moving)
            {
                lines.Remove(pair.Key);
            }
            foreach (KeyValuePair<int, T> pair in moving)
            {
                int index = move(pair.Key);
                if (index >= 1)
                {
                    lines[index] = pair.Value;
                }
            }
        }

        // ---- Copy and paste ----

        /// <summary>Takes the cells of an area, with the row and column formats that apply to them.</summary>
        public CopiedCells Copy(CellArea area)
        {
            var copy = new CopiedCells { RowCount = area.RowCount, ColumnCount = area.ColumnCount };
            foreach (KeyValuePair<long, Cell> pair in CellsIn(area))
            {
                int row = RowOf(pair.Key), column = ColumnOf(pair.Key);
                Cell cell = pair.Value.Clone();
                foreach (string key in LineFormatKeys(row, column))
                {
                    if (cell.Formats == null)
                    {
                        cell.Formats = new Dictionary<string, object>();
                    }
                    if (!cell.Formats.ContainsKey(key))
                    {
                        cell.Formats[key] = GetFormat(row, column, key);
                    }
                }
                copy.Cells.Add(new KeyValuePair<long, Cell>(Key(row - area.Top + 1, column - area.Left + 1), cell));
            }
            if (area.IsEntireRows)
            {
                copy.RowFormats = rowFormats.Where(pair => pair.Key >= area.Top && pair.Key <= area.Bottom)
                    .ToDictionary(pair => pair.Key - area.Top + 1, pair => new Dictionary<string, object>(pair.Value));
            }
            if (area.IsEntireColumns)
            {
                copy.ColumnFormats = columnFormats.Where(pair => pair.Key >= area.Left && pair.Key <= area.Right)
                    .ToDictionary(pair => pair.Key - area.Left + 1, pair => new Dictionary<string, object>(pair.Value));
                copy.ColumnWidths = columnWidths.Where(pair => pair.Key >= area.Left && pair.Key <= area.Right)
                    .ToDictionary(pair => pair.Key - area.Left + 1, pair => pair.Value);
            }
            return copy;
        }

        private IEnumerable<string> LineFormatKeys(int row, int column)
        {
            Dictionary<string, object> formats;
            if (rowFormats.TryGetValue(row, out formats))
            {
                foreach (string key in formats.Keys)
                {
                    yield return key;
                }
            }
            if (columnFormats.TryGetValue(column, out formats))
            {
                foreach (string key in formats.Keys)
                {
                    yield return key;
                }
            }
        }

        /// <summary>
        /// Writes copied cells with their top-left corner at a cell, replacing everything in the
        /// area they cover.
        /// </summary>
        public void Paste(CopiedCells copy, int top, int left)
        {
            var target = new CellArea(top, left, top + copy.RowCount - 1, left + copy.ColumnCount - 1);
            lock (sync)
            {
                foreach (KeyValuePair<long, Cell> pair in CellsIn(target))
                {
                    cells.Remove(pair.Key);
                }
                foreach (KeyValuePair<long, Cell> pair in copy.Cells)
                {
                    cells[Key(top + RowOf(pair.Key) - 1, left + ColumnOf(pair.Key) - 1)] = pair.Value.Clone();
                }
                if (copy.RowFormats != null && target.IsEntireRows)
                {
                    for (int row = target.Top; row <= target.Bottom; row++)
                    {
                        rowFormats.Remove(row);
                    }
                    foreach (KeyValuePair<int, Dictionary<string, object>> pair in copy.RowFormats)
                    {
                        rowFormats[top + pair.Key - 1] = new Dictionary<string, object>(pair.Value);
                    }
                }
                if (copy.ColumnFormats != null && target.IsEntireColumns)
                {
                    for (int column = target.Left; column <= target.Right; column++)
                    {
                        columnFormats.Remove(column);
                        columnWidths.Remove(column);
                    }
                    foreach (KeyValuePair<int, Dictionary<string, object>> pair in copy.ColumnFormats)
                    {
                        columnFormats[left + pair.Key - 1] = new Dictionary<string, object>(pair.Value);
                    }
                    foreach (KeyValuePair<int, double> pair in copy.ColumnWidths)
                    {
                        columnWidths[left + pair.Key - 1] = pair.Value;
                    }
                }
            }
        }

        /// <summary>A full copy of the store, for a copied worksheet.</summary>
        public CellStore Duplicate()
        {
            var store = new CellStore { standardWidth = standardWidth };
            lock (sync)
            {
                foreach (KeyValuePair<long, Cell> pair in cells)
                {
                    store.cells[pair.Key] = pair.Value.Clone();
                }
                foreach (KeyValuePair<int, Dictionary<string, object>> pair in rowFormats)
                {
                    store.rowFormats[pair.Key] = new Dictionary<string, object>(pair.Value);
                }
                foreach (KeyValuePair<int, Dictionary<string, object>> pair in columnFormats)
                {
                    store.columnFormats[pair.Key] = new Dictionary<string, object>(pair.Value);
                }
                foreach (KeyValuePair<int, double> pair in columnWidths)
                {
                    store.columnWidths[pair.Key] = pair.Value;
                }
            }
            return store;
        }
    }
}
