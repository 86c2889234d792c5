// Part of a stand-in for the Office interop assemblies, written from this project's callers.

using System;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>
    /// A worksheet of a workbook, held in memory. Each worksheet keeps its own selection,
    /// starting at A1.
    /// </summary>
    public sealed class Worksheet
    {
        private readonly Workbook workbook;
        private readonly CellStore store;
        private string name;

        internal Worksheet(Workbook workbook, string name, CellStore store)
        {
            this.workbook = workbook;
            this.name = name;
            this.store = store;
            SelectionArea = CellArea.Cell(1, 1);
        }

        internal Application Application
        {
            get { return workbook.Application; }
        }

        internal CellStore Store
        {
            get { return store; }
        }

        internal CellArea SelectionArea { get; set; }

        /// <summary>
        /// The sheet's name: unique in its workbook (ignoring case), 1 to 31 characters, none of
        /// them : \ / ? * [ or ].
        /// </summary>
        public string Name
        {
            get { return name; }
            set
            {
                workbook.Sheets.CheckName(value, this);
                name = value;
            }
        }

        /// <summary>All cells of the sheet.</summary>
        public Range Cells
        {
            get { return new Range(this, CellArea.WholeSheet); }
        }

        /// <summary>All rows of the sheet: Rows.Count is the number of rows, Rows(n) is row n.</summary>
        public Range Rows
        {
            get { return new Range(this, CellArea.WholeSheet, RangeShape.Rows); }
        }

        /// <summary>
        /// The cells named by an address ("A1", "$A$1", "A1:C3") or by a Range of this sheet. With
        /// two arguments, the smallest range that holds both.
        /// </summary>
        public Range Range(object Cell1, [Optional] object Cell2)
        {
            CellArea area = Resolve(Cell1, "Cell1");
            if (!CellValues.IsMissing(Cell2))
            {
                area = area.Union(Resolve(Cell2, "Cell2"));
            }
            return new Range(this, area);
        }

        /// <summary>Makes this the active sheet, and its workbook the active workbook.</summary>
        public void Activate()
        {
            workbook.Activate();
            workbook.ActiveSheet = this;
        }

        /// <summary>
        /// Copies the sheet, with its contents, after another sheet of the same workbook. The copy
        /// is named after this sheet with a number, as "Sheet1 (2)", and becomes the active sheet.
        /// </summary>
        public void Copy([Optional] object After)
        {
            var copy = new Worksheet(workbook, workbook.Sheets.CopyName(name), store.Duplicate());
            workbook.Sheets.Insert(workbook.Sheets.InsertionIndex(After), copy);
            copy.Activate();
        }

        /// <summary>From the first to the last cell that holds a value or format; A1 on an empty sheet.</summary>
        internal CellArea UsedArea
        {
            get { return store.UsedArea() ?? CellArea.Cell(1, 1); }
        }

        internal Range Selection
        {
            get { return new Range(this, SelectionArea); }
        }

        private CellArea Resolve(object reference, string parameter)
        {
            var range = reference as Range;
            if (range != null)
            {
                return range.Area;
            }
            CellArea area;
            if (CellArea.TryParse(reference as string, out area))
            {
                return area;
            }
            throw new ArgumentException("'" + reference + "' is not a cell reference on sheet " + name + ".", parameter);
        }
    }
}
