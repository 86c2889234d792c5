// Part of a stand-in for the Office interop assemblies, written from this project's callers.

using System;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>
    /// The application's window onto the active sheet. Nothing is drawn: the window is taken to
    /// sit at the top-left corner of a 96 dpi screen, scrolled to A1, with a fixed usable area.
    /// </summary>
    public sealed class Window
    {
        private const double PixelsPerPoint = 96.0 / 72.0;
        private readonly Application application;

        internal Window(Application application)
        {
            this.application = application;
            Zoom = 100.0;
            WindowState = XlWindowState.xlNormal;
        }

        /// <summary>Width of the area that shows cells, in points.</summary>
        public double UsableWidth
        {
            get { return 1200; }
        }

        /// <summary>Height of the area that shows cells, in points.</summary>
        public double UsableHeight
        {
            get { return 700; }
        }

        /// <summary>The zoom in percent; 100 unless set.</summary>
        public double Zoom { get; set; }

        public XlWindowState WindowState { get; set; }

        /// <summary>The screen x in pixels of a horizontal distance in points from the sheet's left edge.</summary>
        public int PointsToScreenPixelsX(int Points)
        {
            return (int)Math.Round(Points * Scale);
        }

        /// <summary>The screen y in pixels of a vertical distance in points from the sheet's top edge.</summary>
        public int PointsToScreenPixelsY(int Points)
        {
            return (int)Math.Round(Points * Scale);
        }

        /// <summary>The cell of the active sheet under a screen point in pixels, or null outside the cells.</summary>
        public object RangeFromPoint(int x, int y)
        {
            Worksheet sheet = application.ActiveSheet;
            if (sheet == null || x < 0 || y < 0 || x >= UsableWidth * PixelsPerPoint || y >= UsableHeight * PixelsPerPoint)
            {
                return null;
            }
            int column = sheet.Store.ColumnAt(x / Scale);
            int row = (int)(y / Scale / CellStore.RowHeightPoints) + 1;
            if (column < 1 || row > CellArea.MaxRows)
            {
                return null;
            }
            return new Range(sheet, CellArea.Cell(row, column));
        }

        private double Scale
        {
            get { return PixelsPerPoint * Zoom / 100.0; }
        }
    }
}
