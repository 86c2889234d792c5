// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// A rectangle of cells on a worksheet, and everything the add-in reads and does through one.

using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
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
        /// fills every cell.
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
        /// each row.
        /// </summary>
        public object this[object RowIndex, [Optional] object ColumnIndex]
        {
            get { return Pick(RowIndex, ColumnIndex); }
        }

        private Range Pick(object rowIndex, object columnIndex)
        {
            if (CellValues.IsMissing(columnIndex))
            {
                return ItemAt(ToInt(rowIndex));
            }
            int row = area.Top + ToInt(rowIndex) - 1;
            int column = area.Left + ColumnNumber(columnIndex) - 1;
            return new Range(sheet, CellArea.Cell(row, column));
        }

        private static int ToInt(object index)
        {
            return Convert.ToInt32(index, CultureInfo.InvariantCulture);
        }

        private static int ColumnNumber(object columnIndex)
        {
            var letters = columnIndex as string;
            if (letters != null && CellArea.ColumnNumber(letters.Trim()) > 0)
            {
                return CellArea.ColumnNumber(letters.Trim());
            }
            return ToInt(columnIndex);
        }

        private Range ItemAt(int index)
        {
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

        /// <summary>The number format: "@" keeps what is written as text.</summary>
        public object NumberFormat
        {
            set { SetFormat(FormatKeys.NumberFormat, Convert.ToString(value)); }
        }

        /// <summary>The horizontal alignment, kept as it was set.</summary>
        public object HorizontalAlignment
        {
            set { SetFormat(FormatKeys.HorizontalAlignment, value); }
        }

        /// <summary>Accepted and ignored: nothing here draws columns, so no widths are kept.</summary>
        public object ColumnWidth
        {
            set { }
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
            CellArea used = sheet.UsedArea;
            return new Range(sheet, CellArea.Cell(used.Bottom, used.Right));
        }

        /// <summary>Declared only: see <see cref="Window"/>.</summary>
        public double Left { get; }

        /// <summary>Declared only: see <see cref="Window"/>.</summary>
        public double Top { get; }

        /// <summary>Declared only: see <see cref="Window"/>.</summary>
        public double Width { get; }

        /// <summary>Declared only: see <see cref="Window"/>.</summary>
        public double Height { get; }

        // ---- Actions ----

        /// <summary>Makes the range the selection of its sheet.</summary>
        public void Select()
        {
            sheet.SelectionArea = area;
        }

        /// <summary>
        /// Keeps the selection when the range is a single cell inside it (no active cell is
        /// tracked); otherwise selects the range.
        /// </summary>
        public void Activate()
        {
            if (!IsSingleCell || !sheet.SelectionArea.Contains(area.Top, area.Left))
            {
                sheet.SelectionArea = area;
            }
        }

        /// <summary>Copies the cells for a later paste.</summary>
        public void Copy()
        {
            sheet.Application.CopiedCells = Store.Copy(area);
        }

        /// <summary>
        /// Pastes the cells last copied with <see cref="Copy"/> at the range's top-left cell. They
        /// stay available for more pastes.
        /// </summary>
        /// <param name="Paste">What to paste: everything.</param>
        /// <param name="Operation">Accepted and ignored.</param>
        public void PasteSpecial(XlPasteType Paste = XlPasteType.xlPasteAll, object Operation = null)
        {
            Store.Paste(sheet.Application.CopiedCells, area.Top, area.Left);
        }

        /// <summary>
        /// Deletes the cells: whole rows move the rows below up, and other ranges move the cells
        /// below them up.
        /// </summary>
        public void Delete()
        {
            if (area.IsEntireRows)
            {
                Store.RemoveRows(1, CellArea.MaxColumns, area.Top, area.RowCount);
            }
            else
            {
                Store.RemoveRows(area.Left, area.Right, area.Top, area.RowCount);
            }
        }

        /// <summary>Accepted and ignored, as <see cref="ColumnWidth"/> is.</summary>
        public void AutoFit()
        {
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
                    for (int row = area.Top; row <= area.Bottom; row++)
                    {
                        for (int column = area.Left; column <= area.Right; column++)
                        {
                            yield return new Range(sheet, CellArea.Cell(row, column));
                        }
                    }
                    break;
            }
        }

        // ---- Helpers ----

        private Array NewArray()
        {
            return Array.CreateInstance(typeof(object), new[] { area.RowCount, area.ColumnCount }, new[] { 1, 1 });
        }

        private object CellValue(int row, int column)
        {
            Cell cell = Store.Find(row, column);
            return cell == null ? null : cell.Value;
        }

        private string NumberFormatAt(int row, int column)
        {
            return Store.GetFormat(row, column, FormatKeys.NumberFormat) as string;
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
            if (CellValues.ToContent(value, null) == null)
            {
                Store.ClearContents(area);
                return;
            }
            for (int row = area.Top; row <= area.Bottom; row++)
            {
                for (int column = area.Left; column <= area.Right; column++)
                {
                    Store.SetContent(row, column, CellValues.ToContent(value, NumberFormatAt(row, column)));
                }
            }
        }
    }
}
