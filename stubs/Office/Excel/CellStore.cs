// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// The in-memory contents of one worksheet: cell values and formats.

using System;
using System.Collections.Generic;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>One stored cell. A cell that holds nothing is removed from the store.</summary>
    internal sealed class Cell
    {
        /// <summary>A string, double or DateTime; null when empty.</summary>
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

    /// <summary>The names under which cell formats are stored.</summary>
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
    }

    /// <summary>
    /// The contents of a worksheet. Only cells that hold something are stored; formats are kept
    /// on each cell.
    /// </summary>
    internal sealed class CellStore
    {
        private readonly object sync = new object();
        private readonly Dictionary<long, Cell> cells = new Dictionary<long, Cell>();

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

        /// <summary>A cell's format under a key, or null when none is set.</summary>
        public object GetFormat(int row, int column, string key)
        {
            object value;
            Cell cell = Find(row, column);
            if (cell != null && cell.Formats != null && cell.Formats.TryGetValue(key, out value))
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

        /// <summary>Gives every cell of an area a format.</summary>
        public void SetFormat(CellArea area, string key, object value)
        {
            lock (sync)
            {
                for (int row = area.Top; row <= area.Bottom; row++)
                {
                    for (int column = area.Left; column <= area.Right; column++)
                    {
                        long cellKey = Key(row, column);
                        Cell cell;
                        if (!cells.TryGetValue(cellKey, out cell))
                        {
                            cell = new Cell();
                            cells[cellKey] = cell;
                        }
                        if (cell.Formats == null)
                        {
                            cell.Formats = new Dictionary<string, object>();
                        }
                        cell.Formats[key] = value;
                    }
                }
            }
        }

        // ---- Deleting cells ----

        /// <summary>
        /// Deletes <paramref name="count"/> rows of the columns <paramref name="left"/> to
        /// <paramref name="right"/> from <paramref name="top"/> down: the cells below move up.
        /// </summary>
        public void RemoveRows(int left, int right, int top, int count)
        {
            lock (sync)
            {
                List<KeyValuePair<long, Cell>> moving = CellsIn(new CellArea(top, left, CellArea.MaxRows, right));
                foreach (KeyValuePair<long, Cell> pair in moving)
                {
                    cells.Remove(pair.Key);
                }
                foreach (KeyValuePair<long, Cell> pair in moving)
                {
                    int row = RowOf(pair.Key);
                    if (row >= top + count)
                    {
                        cells[Key(row - count, ColumnOf(pair.Key))] = pair.Value;
                    }
                }
            }
        }

        // ---- Copy and paste ----

        /// <summary>Takes the cells of an area.</summary>
        public CopiedCells Copy(CellArea area)
        {
            var copy = new CopiedCells { RowCount = area.RowCount, ColumnCount = area.ColumnCount };
            foreach (KeyValuePair<long, Cell> pair in CellsIn(area))
            {
                int row = RowOf(pair.Key), column = ColumnOf(pair.Key);
                copy.Cells.Add(new KeyValuePair<long, Cell>(Key(row - area.Top + 1, column - area.Left + 1), pair.Value.Clone()));
            }
            return copy;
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
            }
        }

        /// <summary>A full copy of the store, for a copied worksheet.</summary>
        public CellStore Duplicate()
        {
            var store = new CellStore();
            lock (sync)
            {
                foreach (KeyValuePair<long, Cell> pair in cells)
                {
                    store.cells[pair.Key] = pair.Value.Clone();
                }
            }
            return store;
        }
    }
}
