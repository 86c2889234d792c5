// Part of a stand-in for the Office interop assemblies, written from this project's callers.

using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Microsoft.Vbe.Interop;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>
    /// A spreadsheet application held in memory: workbooks of worksheets whose cells hold values
    /// and formats. It starts with no workbook; a host makes one with <c>Workbooks.Add()</c>,
    /// adds sheets with <c>Sheets.Add()</c> and sets the selection with <c>Range.Select()</c>.
    /// It raises no events.
    /// </summary>
    public class Application
    {
        private readonly Workbooks workbooks;
        private readonly Window window;
        private readonly VBE vbe = new VBE();
        private Workbook activeWorkbook;

        public Application()
        {
            workbooks = new Workbooks(this);
            window = new Window(this);
            StatusBar = false;
            ScreenUpdating = true;
        }

        public Workbooks Workbooks
        {
            get { return workbooks; }
        }

        /// <summary>The workbook being worked on; null when none is open.</summary>
        public Workbook ActiveWorkbook
        {
            get { return activeWorkbook; }
            internal set { activeWorkbook = value; }
        }

        /// <summary>The active workbook's active sheet; null when no workbook is open.</summary>
        public Worksheet ActiveSheet
        {
            get { return activeWorkbook == null ? null : activeWorkbook.ActiveSheet; }
        }

        /// <summary>The selected cells of the active sheet; null when no workbook is open.</summary>
        public Range Selection
        {
            get { return ActiveSheet == null ? null : ActiveSheet.Selection; }
        }

        /// <summary>The sheets of the active workbook; null when no workbook is open.</summary>
        public Sheets Sheets
        {
            get { return activeWorkbook == null ? null : activeWorkbook.Sheets; }
        }

        /// <summary>The same as <see cref="Sheets"/>: every sheet is a worksheet.</summary>
        public Sheets Worksheets
        {
            get { return Sheets; }
        }

        public Window ActiveWindow
        {
            get { return window; }
        }

        /// <summary>The status bar text, or False when the application shows its own.</summary>
        public object StatusBar { get; set; }

        /// <summary>Stored only: nothing is drawn either way.</summary>
        public bool ScreenUpdating { get; set; }

        /// <summary>The version number as text.</summary>
        public string Version
        {
            get { return "16.0"; }
        }

        /// <summary>The main window's handle; 0, as there is no window.</summary>
        public int Hwnd
        {
            get { return 0; }
        }

        /// <summary>The macro editor and its project of code modules.</summary>
        public VBE VBE
        {
            get { return vbe; }
        }

        /// <summary>
        /// Loads an add-in library of worksheet functions. Nothing is loaded: the result only
        /// says whether the file exists.
        /// </summary>
        public bool RegisterXLL(string Filename)
        {
            return !string.IsNullOrEmpty(Filename) && File.Exists(Filename);
        }

        /// <summary>Converts inches to points.</summary>
        public double InchesToPoints(double Inches)
        {
            return Inches * 72;
        }

        /// <summary>
        /// Asks the user for a value in a small modal dialog and returns it, or False when the
        /// user cancels. With <paramref name="Type"/> 8 the user types a cell reference ("B2",
        /// "B2:D9", "Sheet2!B2") and the Range it names is returned; the box starts with
        /// <paramref name="Default"/> or, without one, the selection's address. With any other
        /// type the text is returned.
        /// </summary>
        /// <param name="Left">Accepted and ignored: the dialog is centred.</param>
        /// <param name="Top">Accepted and ignored.</param>
        /// <param name="HelpFile">Accepted and ignored.</param>
        /// <param name="HelpContextID">Accepted and ignored.</param>
        public object InputBox(string Prompt, [Optional] object Title, [Optional] object Default, [Optional] object Left,
            [Optional] object Top, [Optional] object HelpFile, [Optional] object HelpContextID, [Optional] object Type)
        {
            bool wantsRange = !CellValues.IsMissing(Type) && CellValues.ToInt(Type, "Type") == 8;
            string title = CellValues.IsMissing(Title) ? "Input" : Convert.ToString(Title);
            string initial;
            if (!CellValues.IsMissing(Default))
            {
                var range = Default as Range;
                initial = range != null ? range.Address(false, false) : Convert.ToString(Default);
            }
            else
            {
                initial = wantsRange && Selection != null ? Selection.Address(false, false) : string.Empty;
            }

            Range picked = null;
            Func<string, bool> accepts = text => !wantsRange || TryFindRange(text, out picked);
            using (var dialog = new InputBoxDialog(Prompt, title, initial, accepts, "The reference is not valid."))
            {
                if (dialog.ShowDialog() != DialogResult.OK)
                {
                    return false;
                }
                return wantsRange ? (object)picked : dialog.Answer;
            }
        }

        /// <summary>The cells last copied without a destination, waiting to be pasted.</summary>
        internal CopiedCells CopiedCells { get; set; }

        /// <summary>Finds the range a typed reference names, on the active sheet unless it names a sheet.</summary>
        private bool TryFindRange(string text, out Range range)
        {
            range = null;
            if (activeWorkbook == null || string.IsNullOrWhiteSpace(text))
            {
                return false;
            }
            string sheetName, address;
            CellArea.SplitSheetName(text.Trim().TrimStart('='), out sheetName, out address);
            Worksheet sheet = sheetName == null ? ActiveSheet : activeWorkbook.Sheets.Find(sheetName);
            CellArea area;
            if (sheet == null || !CellArea.TryParse(address, out area))
            {
                return false;
            }
            range = new Range(sheet, area);
            return true;
        }
    }
}
