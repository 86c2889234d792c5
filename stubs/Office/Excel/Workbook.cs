// Part of a stand-in for the Office interop assemblies, written from this project's callers.

using System;
using System.IO;
using System.Text;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>
    /// A workbook held in memory. Saving writes its sheets as plain text, one tab-separated line
    /// per row under a "[sheet name]" line, not as a spreadsheet file.
    /// </summary>
    public sealed class Workbook
    {
        private readonly Application application;
        private readonly Sheets sheets;

        internal Workbook(Application application, string name)
        {
            this.application = application;
            Name = name;
            Path = string.Empty;
            sheets = new Sheets(this);
        }

        internal Application Application
        {
            get { return application; }
        }

        /// <summary>"Book" and a number until the workbook is saved under a file name.</summary>
        public string Name { get; private set; }

        /// <summary>The folder the workbook was saved to; empty before it is saved.</summary>
        private string Path { get; set; }

        /// <summary>The saved file's full path, or just the name before the workbook is saved.</summary>
        public string FullName
        {
            get { return Path.Length == 0 ? Name : System.IO.Path.Combine(Path, Name); }
        }

        public Sheets Sheets
        {
            get { return sheets; }
        }

        /// <summary>The same collection as <see cref="Sheets"/>: every sheet is a worksheet.</summary>
        public Sheets Worksheets
        {
            get { return sheets; }
        }

        /// <summary>The sheet that is shown and that the application's ActiveSheet gives.</summary>
        public Worksheet ActiveSheet { get; internal set; }

        /// <summary>Makes this the application's active workbook.</summary>
        internal void Activate()
        {
            application.ActiveWorkbook = this;
        }

        /// <summary>Writes the workbook to its file; does nothing before it has been saved once with SaveAs.</summary>
        public void Save()
        {
            if (Path.Length > 0)
            {
                WriteTo(FullName);
            }
        }

        /// <summary>Writes the workbook to a file, which becomes its name and path.</summary>
        public void SaveAs(object Filename)
        {
            string file = System.IO.Path.GetFullPath(Convert.ToString(Filename));
            WriteTo(file);
            Path = System.IO.Path.GetDirectoryName(file);
            Name = System.IO.Path.GetFileName(file);
        }

        private void WriteTo(string file)
        {
            var text = new StringBuilder();
            foreach (Worksheet sheet in sheets)
            {
                text.Append('[').Append(sheet.Name).Append(']').AppendLine();
                lock (sheet.Store.SyncRoot)
                {
                    CellStore store = sheet.Store;
                    CellArea used = sheet.UsedArea;
                    for (int row = 1; row <= used.Bottom; row++)
                    {
                        for (int column = 1; column <= used.Right; column++)
                        {
                            if (column > 1)
                            {
                                text.Append('\t');
                            }
                            Cell cell = store.Find(row, column);
                            if (cell != null)
                            {
                                text.Append(CellValues.ToDisplayText(cell.Value));
                            }
                        }
                        text.AppendLine();
                    }
                }
            }
            File.WriteAllText(file, text.ToString(), Encoding.UTF8);
        }
    }
}
