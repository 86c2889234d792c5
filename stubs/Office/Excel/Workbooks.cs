// Part of a stand-in for the Office interop assemblies, written from this project's callers.

using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>The open workbooks, counted from 1.</summary>
    public sealed class Workbooks : IEnumerable
    {
        private readonly Application application;
        private readonly List<Workbook> books = new List<Workbook>();
        private int lastNumber;

        internal Workbooks(Application application)
        {
            this.application = application;
        }

        public int Count
        {
            get { return books.Count; }
        }

        /// <summary>The workbook with a name (ignoring case) or at a position counted from 1.</summary>
        public Workbook this[object Index]
        {
            get
            {
                var name = Index as string;
                if (name != null)
                {
                    Workbook found = books.Find(book => string.Equals(book.Name, name, StringComparison.OrdinalIgnoreCase));
                    if (found == null)
                    {
                        throw new ArgumentException("There is no workbook named '" + name + "'.", "Index");
                    }
                    return found;
                }
                int position = CellValues.ToInt(Index, "Index");
                if (position < 1 || position > books.Count)
                {
                    throw new ArgumentOutOfRangeException("Index", "There is no workbook " + position + ".");
                }
                return books[position - 1];
            }
        }

        /// <summary>
        /// Makes a new workbook with one empty sheet, "Sheet1", and makes it the active workbook.
        /// </summary>
        /// <param name="Template">Must be missing: workbooks cannot be made from files.</param>
        public Workbook Add([Optional] object Template)
        {
            if (!CellValues.IsMissing(Template))
            {
                throw new NotSupportedException("Workbooks can only be made empty.");
            }
            Workbook book = AddEmpty();
            book.Sheets.Insert(0, new Worksheet(book, book.Sheets.NewName(), new CellStore()));
            book.Sheets[1].Activate();
            return book;
        }

        public IEnumerator GetEnumerator()
        {
            return books.ToArray().GetEnumerator();
        }

        /// <summary>Makes a new workbook without sheets; the caller gives it at least one.</summary>
        internal Workbook AddEmpty()
        {
            lastNumber++;
            var book = new Workbook(application, "Book" + lastNumber.ToString(CultureInfo.InvariantCulture));
            books.Add(book);
            return book;
        }
    }
}
