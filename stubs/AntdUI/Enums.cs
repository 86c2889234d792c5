// Part of a stand-in for the AntdUI package, written from how 003_RalmeRia uses it.
// Each enum holds only the members the callers name; properties of these types are
// nullable, and null means "not set" (the plain look).

namespace AntdUI
{
    /// <summary>Colour scheme of a button or cell button.</summary>
    public enum TTypeMini
    {
        Primary,
        Info,
        Error
    }

    /// <summary>Shape of a progress bar: Round gives fully rounded ends.</summary>
    public enum TShapeProgress
    {
        Round
    }

    /// <summary>Colour mode of a window.</summary>
    public enum TAMode
    {
        Light
    }

    /// <summary>How table cells enter edit mode: Click edits a cell as soon as it is clicked.</summary>
    public enum TEditMode
    {
        Click
    }

    /// <summary>Alignment of a table column.</summary>
    public enum ColumnAlign
    {
        Right
    }
}
