// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// Spreadsheet enumerations: only the members the add-in names are declared.

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>The direction <see cref="Range.End"/> moves in.</summary>
    public enum XlDirection
    {
        /// <summary>Upward.</summary>
        xlUp = 1
    }

    /// <summary>Which cells <see cref="Range.SpecialCells"/> picks.</summary>
    public enum XlCellType
    {
        /// <summary>The last used cell: the used range's bottom-right corner.</summary>
        xlCellTypeLastCell = 1
    }

    /// <summary>What <see cref="Range.PasteSpecial"/> pastes.</summary>
    public enum XlPasteType
    {
        /// <summary>Values and formats.</summary>
        xlPasteAll = 1
    }

    /// <summary>The state of a window.</summary>
    public enum XlWindowState
    {
        xlMinimized = 2
    }
}
