// Part of a stand-in for the Office interop assemblies, written from this project's callers.

using System.Globalization;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>The open workbooks.</summary>
    public sealed class Workbooks
    {
        private readonly Application application;
        private int lastNumber;

        internal Workbooks(Application application)
        {
            this.application = application;
        }

        /// <summary>
        /// Makes a new workbook with one empty sheet, "Sheet1", and makes it the active workbook.
        /// </summary>
        /// <param name="Template">Accepted and ignored: workbooks are made empty.</param>
        public Workbook Add([Optional] object Template)
        {
            lastNumber++;
            var book = new Workbook(application, "Book" + lastNumber.ToString(CultureInfo.InvariantCulture));
            book.Sheets.Insert(0, new Worksheet(book, book.Sheets.NewName(), new CellStore()));
            book.Sheets[1].Activate();
            return book;
        }
    }
}
