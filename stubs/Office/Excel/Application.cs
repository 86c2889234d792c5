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
    /// and formats. It starts with no workbook; a host makes one with <c>Workbooks.Add()</c>
    /// and sets the selection with <c>Range.Select()</c>. It raises no events.
    /// </summary>
    public class Application
    {
        private readonly Workbooks workbooks;
        private readonly VBE vbe = new VBE();
        private Workbook activeWorkbook;

        public Application()
        {
            workbooks = new Workbooks(this);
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

        /// <summary>The active workbook's active sheet.</summary>
        public Worksheet ActiveSheet
        {
            get { return activeWorkbook.ActiveSheet; }
        }

        /// <summary>The selected cells of the active sheet.</summary>
        public Range Selection
        {
            get { return ActiveSheet.Selection; }
        }

        /// <summary>The sheets of the active workbook.</summary>
        public Sheets Sheets
        {
            get { return activeWorkbook.Sheets; }
        }

        /// <summary>The same as <see cref="Sheets"/>: every sheet is a worksheet.</summary>
        public Sheets Worksheets
        {
            get { return Sheets; }
        }

        /// <summary>Declared only: see <see cref="Window"/>.</summary>
        public Window ActiveWindow { get; }

        /// <summary>The status bar text.</summary>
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

        /// <summary>The macro editor, declared only.</summary>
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
        /// Asks the user in a small modal dialog for a cell reference of the active sheet ("B2",
        /// "B2:D9"), starting with the selection's address, and returns the Range it names, or
        /// False when the user cancels. The add-in asks only for references (Type 8), so the
        /// other arguments are accepted and ignored.
        /// </summary>
        public object InputBox(string Prompt, [Optional] object Title, [Optional] object Default, [Optional] object Left,
            [Optional] object Top, [Optional] object HelpFile, [Optional] object HelpContextID, [Optional] object Type)
        {
            Range picked = null;
            Func<string, bool> accepts = text => TryFindRange(text, out picked);
            using (var dialog = new InputBoxDialog(Prompt, Convert.ToString(Title), Selection.Area.ToAddress(), accepts, "The reference is not valid."))
            {
                return dialog.ShowDialog() == DialogResult.OK ? (object)picked : false;
            }
        }

        /// <summary>The cells last copied, waiting to be pasted.</summary>
        internal CopiedCells CopiedCells { get; set; }

        /// <summary>Finds the range of the active sheet that a typed reference names.</summary>
        private bool TryFindRange(string text, out Range range)
        {
            range = null;
            CellArea area;
            if (!CellArea.TryParse(text.Trim().TrimStart('='), out area))
            {
                return false;
            }
            range = new Range(ActiveSheet, area);
            return true;
        }
    }
}
