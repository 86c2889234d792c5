// Part of a stand-in for the Office interop assemblies, written from this project's callers.

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>
    /// The application's window onto the active sheet, declared only: the add-in reads it for
    /// SpotLight's band, whose start stops before that under Mono (user32's SetWindowLong is
    /// missing), so the stand-in has no window.
    /// </summary>
    public interface Window
    {
        /// <summary>Width of the area that shows cells, in points.</summary>
        double UsableWidth { get; }

        /// <summary>Height of the area that shows cells, in points.</summary>
        double UsableHeight { get; }

        /// <summary>The zoom in percent.</summary>
        double Zoom { get; }

        XlWindowState WindowState { get; }

        /// <summary>The screen x in pixels of a horizontal distance in points from the sheet's left edge.</summary>
        int PointsToScreenPixelsX(int Points);

        /// <summary>The screen y in pixels of a vertical distance in points from the sheet's top edge.</summary>
        int PointsToScreenPixelsY(int Points);

        /// <summary>The cell of the active sheet under a screen point in pixels, or null outside the cells.</summary>
        object RangeFromPoint(int x, int y);
    }
}
