// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// A rectangle of cells on a worksheet, and everything the add-in reads and does through one.

using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>
    /// Declares <c>Range.Value</c>. Callers write both <c>rng.Value</c> and
    /// <c>rng.Value(Missing.Value)</c>, so Value is a property with one optional parameter. C#
    /// lets a class name its indexers only once, and <see cref="Range"/> uses that for its default
    /// member Item, so Value is declared here.
    /// </summary>
    public abstract class RangeBase
    {
        internal RangeBase()
        {
        }

        /// <summary>
        /// The value of a single cell, or a 1-based object[rows, columns] for several cells.
        /// Empty cells read as null, numbers as Double, and dates as DateTime. Writing a value
        /// fills every cell; writing an array fills cells by position, and a one-row or one-column
        /// array repeats across the range.
        /// </summary>
        /// <param name="RangeValueDataType">Accepted and ignored.</param>
        [IndexerName("Value")]
        public object this[[Optional] object RangeValueDataType]
        {
            get { return GetValue(); }
            set { SetValue(value); }
        }

        internal abstract object GetValue();

        internal abstract void SetValue(object value);
    }

    /// <summary>What the members of a range are when it is indexed, counted or enumerated.</summary>
    internal enum RangeShape
    {
        Cells,
        Rows,
        Columns
    }

    /// <summary>
    /// A rectangle of cells on a worksheet. Ranges are views: they read and write the worksheet's
    /// cells directly. The default member Item picks a cell (or a row or column of a Rows or
    /// Columns range) relative to the range's top-left corner.
    /// </summary>
    public sealed class Range : RangeBase, IEnumerable
    {
        private readonly Worksheet sheet;
        private readonly CellArea area;
        private readonly RangeShape shape;

        internal Range(Worksheet sheet, CellArea area, RangeShape shape = RangeShape.Cells)
        {
            this.sheet = sheet;
            this.area = area;
            this.shape = shape;
        }

        internal Worksheet Sheet
        {
            get { return sheet; }
        }

        internal CellArea Area
        {
            get { return area; }
        }

        private CellStore Store
        {
            get { return sheet.Store; }
        }

        private bool IsSingleCell
        {
            get { return area.Top == area.Bottom && area.Left == area.Right; }
        }

        /// <summary>
        /// With two arguments, the cell at that row and column of the range, counted from 1 at the
        /// top-left; the column may be given by letters ("A"). With one argument, the n-th row of a
        /// Rows range, the n-th column of a Columns range, or else the n-th cell counting along
        /// each row. Writing sets that cell's value.
        /// </summary>
        public object this[object RowIndex, [Optional] object ColumnIndex]
        {
            get { return Pick(RowIndex, ColumnIndex); }
            set { Pick(RowIndex, ColumnIndex).SetValue(value); }
        }

        private Range Pick(object rowIndex, object columnIndex)
        {
            if (CellValues.IsMissing(columnIndex))
            {
                return ItemAt(CellValues.ToInt(rowIndex, "RowIndex"));
            }
            int row = area.Top + CellValues.ToInt(rowIndex, "RowIndex") - 1;
            int column = area.Left + ColumnNumber(columnIndex) - 1;
            return new Range(sheet, CellArea.Cell(row, column));
        }

        private static int ColumnNumber(object columnIndex)
        {
            var letters = columnIndex as string;
            if (letters != null && CellArea.ColumnNumber(letters.Trim()) > 0)
            {
                return CellArea.ColumnNumber(letters.Trim());
            }
            return CellValues.ToInt(columnIndex, "ColumnIndex");
        }

        private Range ItemAt(int index)
        {
            if (index < 1)
            {
                throw new ArgumentOutOfRangeException("RowIndex", "The index counts from 1.");
            }
            switch (shape)
            {
                case RangeShape.Rows:
                    int row = area.Top + index - 1;
                    return new Range(sheet, new CellArea(row, area.Left, row, area.Right), RangeShape.Rows);
                case RangeShape.Columns:
                    int column = area.Left + index - 1;
                    return new Range(sheet, new CellArea(area.Top, column, area.Bottom, column), RangeShape.Columns);
                default:
                    int width = area.ColumnCount;
                    return new Range(sheet, CellArea.Cell(area.Top + (index - 1) / width, area.Left + (index - 1) % width));
            }
        }

        // ---- Contents ----

        /// <summary>
        /// The number format: "General" unless set, "@" for text. Null when the cells differ.
        /// </summary>
        public object NumberFormat
        {
            get { return GetFormat(FormatKeys.NumberFormat, CellValues.GeneralFormat); }
            set { SetFormat(FormatKeys.NumberFormat, CellValues.IsMissing(value) ? null : Convert.ToString(value)); }
        }

        /// <summary>The horizontal alignment as it was set; null when not set or when the cells differ.</summary>
        public object HorizontalAlignment
        {
            get { return GetFormat(FormatKeys.HorizontalAlignment, null); }
            set { SetFormat(FormatKeys.HorizontalAlignment, CellValues.IsMissing(value) ? null : value); }
        }

        /// <summary>The width of the range's columns in characters; null when they differ.</summary>
        public object ColumnWidth
        {
            get
            {
                double width = Store.GetColumnWidth(area.Left);
                for (int column = area.Left + 1; column <= area.Right; column++)
                {
                    if (Store.GetColumnWidth(column) != width)
                    {
                        return null;
                    }
                }
                return width;
            }
            set
            {
                double width = Convert.ToDouble(value);
                if (width < 0 || width > 255)
                {
                    throw new ArgumentOutOfRangeException("value", "A column width lies between 0 and 255 characters.");
                }
                Store.SetColumnWidth(area, width);
            }
        }

        /// <summary>Fill of the cells.</summary>
        public Interior Interior
        {
            get { return new Interior(this); }
        }

        // ---- Position and size ----

        /// <summary>The first row's number.</summary>
        public int Row
        {
            get { return area.Top; }
        }

        /// <summary>The first column's number.</summary>
        public int Column
        {
            get { return area.Left; }
        }

        /// <summary>Rows of a Rows range, columns of a Columns range, cells of any other.</summary>
        public int Count
        {
            get
            {
                switch (shape)
                {
                    case RangeShape.Rows:
                        return area.RowCount;
                    case RangeShape.Columns:
                        return area.ColumnCount;
                    default:
                        return checked((int)area.CellCount);
                }
            }
        }

        /// <summary>The same cells, indexed, counted and enumerated by row.</summary>
        public Range Rows
        {
            get { return new Range(sheet, area, RangeShape.Rows); }
        }

        /// <summary>The same cells, indexed, counted and enumerated by column.</summary>
        public Range Columns
        {
            get { return new Range(sheet, area, RangeShape.Columns); }
        }

        /// <summary>The same cells, indexed, counted and enumerated by cell.</summary>
        public Range Cells
        {
            get { return new Range(sheet, area); }
        }

        /// <summary>The whole rows the range lies in.</summary>
        public Range EntireRow
        {
            get { return new Range(sheet, new CellArea(area.Top, 1, area.Bottom, CellArea.MaxColumns), RangeShape.Rows); }
        }

        /// <summary>The whole columns the range lies in.</summary>
        public Range EntireColumn
        {
            get { return new Range(sheet, new CellArea(1, area.Left, CellArea.MaxRows, area.Right), RangeShape.Columns); }
        }

        /// <summary>
        /// The cell reached from the top-left cell as Ctrl+arrow would: upward, the top of the
        /// current block of filled cells, or else the next filled cell above, or row 1.
        /// </summary>
        public Range End(XlDirection Direction)
        {
            if (Direction != XlDirection.xlUp)
            {
                throw new ArgumentOutOfRangeException("Direction");
            }
            int row = area.Top;
            int column = area.Left;
            if (row > 1 && Store.HasContent(row, column) && Store.HasContent(row - 1, column))
            {
                while (row > 1 && Store.HasContent(row - 1, column))
                {
                    row--;
                }
            }
            else if (row > 1)
            {
                row = Math.Max(1, Store.LastContentRowAbove(column, row));
            }
            return new Range(sheet, CellArea.Cell(row, column));
        }

        /// <summary>For xlCellTypeLastCell, the bottom-right cell of the used range.</summary>
        public Range SpecialCells(XlCellType Type)
        {
            if (Type != XlCellType.xlCellTypeLastCell)
            {
                throw new ArgumentOutOfRangeException("Type");
            }
            CellArea used = sheet.UsedArea;
            return new Range(sheet, CellArea.Cell(used.Bottom, used.Right));
        }

        /// <summary>The A1-style address, such as "$A$1:$C$3"; the "$" signs are left out on request.</summary>
        public string Address([Optional] object RowAbsolute, [Optional] object ColumnAbsolute)
        {
            return area.ToAddress(CellValues.ToBool(RowAbsolute, true), CellValues.ToBool(ColumnAbsolute, true));
        }

        /// <summary>Distance in points from the sheet's left edge.</summary>
        public double Left
        {
            get { return Store.ColumnLeft(area.Left); }
        }

        /// <summary>Distance in points from the sheet's top edge.</summary>
        public double Top
        {
            get { return (area.Top - 1) * CellStore.RowHeightPoints; }
        }

        /// <summary>Width in points.</summary>
        public double Width
        {
            get { return Store.ColumnLeft(area.Right + 1) - Store.ColumnLeft(area.Left); }
        }

        /// <summary>Height in points.</summary>
        public double Height
        {
            get { return area.RowCount * CellStore.RowHeightPoints; }
        }

        // ---- Actions ----

        /// <summary>Makes the range the selection. The sheet must be active.</summary>
        public void Select()
        {
            sheet.RequireActive("Select");
            sheet.SelectionArea = area;
        }

        /// <summary>
        /// Keeps the selection when the range is a single cell inside it (no active cell is
        /// tracked); otherwise selects the range. The sheet must be active.
        /// </summary>
        public void Activate()
        {
            sheet.RequireActive("Activate");
            if (!IsSingleCell || !sheet.SelectionArea.Contains(area.Top, area.Left))
            {
                sheet.SelectionArea = area;
            }
        }

        /// <summary>Copies the cells to a destination range's top-left cell, or, without one, for a later paste.</summary>
        public void Copy([Optional] object Destination)
        {
            CopiedCells copy = Store.Copy(area);
            var target = Destination as Range;
            if (target != null)
            {
                target.Store.Paste(copy, target.area.Top, target.area.Left);
            }
            else if (CellValues.IsMissing(Destination))
            {
                sheet.Application.CopiedCells = copy;
            }
            else
            {
                throw new ArgumentException("The destination must be a Range.", "Destination");
            }
        }

        /// <summary>
        /// Pastes the cells last copied with <see cref="Copy"/> at the range's top-left cell. They
        /// stay available for more pastes.
        /// </summary>
        /// <param name="Paste">What to paste; only everything is supported.</param>
        /// <param name="Operation">Accepted and ignored.</param>
        public void PasteSpecial(XlPasteType Paste = XlPasteType.xlPasteAll, object Operation = null)
        {
            CopiedCells copy = sheet.Application.CopiedCells;
            if (copy == null)
            {
                throw new InvalidOperationException("Nothing has been copied.");
            }
            if (Paste != XlPasteType.xlPasteAll)
            {
                throw new ArgumentOutOfRangeException("Paste");
            }
            Store.Paste(copy, area.Top, area.Left);
        }

        /// <summary>
        /// Deletes the cells: whole rows move the rows below up, whole columns move the columns to
        /// the right left, and other ranges move the cells below them up.
        /// </summary>
        public void Delete()
        {
            if (area.IsEntireColumns && !area.IsEntireRows)
            {
                Store.RemoveColumns(1, CellArea.MaxRows, area.Left, area.ColumnCount);
            }
            else if (area.IsEntireRows)
            {
                Store.RemoveRows(1, CellArea.MaxColumns, area.Top, area.RowCount);
            }
            else
            {
                Store.RemoveRows(area.Left, area.Right, area.Top, area.RowCount);
            }
        }

        /// <summary>
        /// Sizes each column of a Columns range to its widest text (wide characters count twice);
        /// an empty column gets the standard width. Rows keep their fixed height.
        /// </summary>
        public void AutoFit()
        {
            if (shape == RangeShape.Rows)
            {
                return;
            }
            if (shape != RangeShape.Columns)
            {
                throw new InvalidOperationException("AutoFit works on whole rows or columns.");
            }
            var widths = new Dictionary<int, double>();
            foreach (KeyValuePair<long, Cell> pair in Store.CellsIn(area))
            {
                if (pair.Value.HasContent)
                {
                    int row = CellStore.RowOf(pair.Key), column = CellStore.ColumnOf(pair.Key);
                    double width = CellValues.TextWidth(DisplayText(row, column));
                    double known;
                    widths[column] = widths.TryGetValue(column, out known) ? Math.Max(known, width) : width;
                }
            }
            for (int column = area.Left; column <= area.Right; column++)
            {
                double width;
                if (widths.TryGetValue(column, out width) && width > 0)
                {
                    Store.SetColumnWidth(CellArea.Cell(1, column), Math.Min(255, width + 1));
                }
                else
                {
                    Store.ResetColumnWidth(column);
                }
            }
        }

        /// <summary>Enumerates rows for a Rows range, columns for a Columns range, else cells row by row.</summary>
        public IEnumerator GetEnumerator()
        {
            switch (shape)
            {
                case RangeShape.Rows:
                    for (int row = area.Top; row <= area.Bottom; row++)
                    {
                        yield return new Range(sheet, new CellArea(row, area.Left, row, area.Right), RangeShape.Rows);
                    }
                    break;
                case RangeShape.Columns:
                    for (int column = area.Left; column <= area.Right; column++)
                    {
                        yield return new Range(sheet, new CellArea(area.Top, column, area.Bottom, column), RangeShape.Columns);
                    }
                    break;
                default:
                    foreach (long key in Positions())
                    {
                        yield return new Range(sheet, CellArea.Cell(CellStore.RowOf(key), CellStore.ColumnOf(key)));
                    }
                    break;
            }
        }

        // ---- Helpers ----

        private IEnumerable<long> Positions()
        {
            for (int row = area.Top; row <= area.Bottom; row++)
            {
                for (int column = area.Left; column <= area.Right; column++)
                {
                    yield return CellStore.Key(row, column);
                }
            }
        }

        private Array NewArray()
        {
            return Array.CreateInstance(typeof(object), new[] { area.RowCount, area.ColumnCount }, new[] { 1, 1 });
        }

        internal object CellValue(int row, int column)
        {
            Cell cell = Store.Find(row, column);
            return cell == null ? null : cell.Value;
        }

        private string DisplayText(int row, int column)
        {
            return CellValues.ToDisplayText(CellValue(row, column), NumberFormatAt(row, column));
        }

        private string NumberFormatAt(int row, int column)
        {
            return Store.GetFormat(row, column, FormatKeys.NumberFormat) as string ?? CellValues.GeneralFormat;
        }

        internal object GetFormat(string key, object fallback)
        {
            return Store.GetCommonFormat(area, key, fallback);
        }

        internal void SetFormat(string key, object value)
        {
            Store.SetFormat(area, key, value);
        }

        internal override object GetValue()
        {
            if (IsSingleCell)
            {
                return CellValue(area.Top, area.Left);
            }
            Array values = NewArray();
            foreach (KeyValuePair<long, Cell> pair in Store.CellsIn(area))
            {
                values.SetValue(pair.Value.Value, CellStore.RowOf(pair.Key) - area.Top + 1, CellStore.ColumnOf(pair.Key) - area.Left + 1);
            }
            return values;
        }

        internal override void SetValue(object value)
        {
            var array = value as Array;
            if (array == null)
            {
                if (CellValues.ToContent(value, null) == null)
                {
                    Store.ClearContents(area);
                    return;
                }
            }
            else if (array.Rank > 2)
            {
                throw new ArgumentException("Only arrays of one or two dimensions can be written.", "value");
            }
            for (int row = area.Top; row <= area.Bottom; row++)
            {
                for (int column = area.Left; column <= area.Right; column++)
                {
                    object input = array == null ? value : ElementFor(array, row - area.Top, column - area.Left);
                    Store.SetContent(row, column, CellValues.ToContent(input, NumberFormatAt(row, column)));
                }
            }
        }

        /// <summary>
        /// The element of an array written to the cell at a 0-based offset. A one-dimensional
        /// array is one row. One row repeats down and one column repeats across; other cells
        /// beyond the array get nothing.
        /// </summary>
        private static object ElementFor(Array array, int rowOffset, int columnOffset)
        {
            bool flat = array.Rank == 1;
            int rows = flat ? 1 : array.GetLength(0);
            int columns = flat ? array.GetLength(0) : array.GetLength(1);
            int row = rows == 1 ? 0 : rowOffset;
            int column = columns == 1 ? 0 : columnOffset;
            if (rows == 0 || columns == 0 || row >= rows || column >= columns)
            {
                return null;
            }
            if (flat)
            {
                return array.GetValue(array.GetLowerBound(0) + column);
            }
            return array.GetValue(array.GetLowerBound(0) + row, array.GetLowerBound(1) + column);
        }
    }
}
