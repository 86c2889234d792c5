// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// Tables: in the text, each cell is a paragraph ended by the cell's end mark, and each row is
// followed by a row end mark.

using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Word
{
    public class Tables
    {
        internal Tables()
        {
        }

        /// <summary>
        /// Puts an empty table of NumRows × NumColumns cells in place of the range, in a paragraph of
        /// its own, and sets the insertion point in its first cell.
        /// </summary>
        public Table Add(Range Range, int NumRows, int NumColumns, [Optional] object DefaultTableBehavior, [Optional] object AutoFitBehavior)
        {
            var document = Range.Document;
            int at = Range.Start;
            var letters = document.Typed(at, at > 0 && !document.Letters[at - 1].EndsParagraph ? "\r" : string.Empty);
            var table = new Table { Document = document };
            for (int row = 0; row < NumRows; row++)
            {
                for (int column = 0; column < NumColumns; column++)
                {
                    letters.Add(new Letter('\a') { Cell = new Cell { Table = table } });
                }
                letters.Add(new Letter('\a') { Row = table });
            }
            document.Replace(at, Range.End, letters, null);
            at += letters.Count(l => l.C == '\r');
            document.Sel.SetRange(at, at);
            return table;
        }
    }

    [Serializable]
    public class Table
    {
        [NonSerialized]
        internal Document Document;

        internal Table()
        {
            Borders = new Borders();
            Rows = new Rows();
        }

        public Borders Borders { get; private set; }

        public Rows Rows { get; private set; }

        /// <summary>From the start of the first cell to the end of the last row.</summary>
        public Range Range
        {
            get
            {
                var letters = Document.Letters;
                int first = letters.FindIndex(l => l.Row == this || l.Cell != null && l.Cell.Table == this);
                return new Range(Document, Document.ParagraphStart(first), letters.FindLastIndex(l => l.Row == this) + 1);
            }
        }
    }

    [Serializable]
    public class Borders
    {
        /// <summary>The line style of the table's outside border; 0 draws none.</summary>
        public int OutsideLineStyle { get; set; }
    }

    [Serializable]
    public class Rows
    {
        public WdRowAlignment Alignment { get; set; }
    }

    /// <summary>Table cells, counted from 1.</summary>
    public class Cells
    {
        private readonly List<Cell> cells;

        internal Cells(List<Cell> cells)
        {
            this.cells = cells;
        }

        public Cell this[int Index]
        {
            get { return cells[Index - 1]; }
        }
    }

    /// <summary>A table cell: its size in points and its vertical alignment are kept with it.</summary>
    [Serializable]
    public class Cell
    {
        internal Table Table;

        public float Width { get; set; }

        public float Height { get; set; }

        public int VerticalAlignment { get; set; }

        /// <summary>Selects the cell's text and its end mark.</summary>
        public void Select()
        {
            var document = Table.Document;
            int mark = document.Letters.FindIndex(l => l.Cell == this);
            document.Sel.SetRange(document.ParagraphStart(mark), mark + 1);
        }
    }
}
