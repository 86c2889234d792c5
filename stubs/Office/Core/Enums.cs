// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// Shared Office enumerations: only the members the add-in names are declared.

namespace Microsoft.Office.Core
{
    /// <summary>
    /// A three-way flag. msoTrue and msoFalse have the values of VB's True and False, so that the
    /// add-in's Not and If tests on these values read as Boolean tests.
    /// </summary>
    public enum MsoTriState
    {
        msoTrue = -1,
        msoFalse = 0,
        msoCTrue = 1
    }

    /// <summary>What kind of shape a shape is.</summary>
    public enum MsoShapeType
    {
        msoAutoShape = 1,
        msoGroup = 2,
        msoPicture = 3,
        msoPlaceholder = 4,
        msoTextBox = 5,
        msoTextEffect = 6
    }

    /// <summary>The direction of text in a new text box.</summary>
    public enum MsoTextOrientation
    {
        msoTextOrientationHorizontal = 1
    }

    /// <summary>The outline of a new auto shape.</summary>
    public enum MsoAutoShapeType
    {
        msoShapeRectangle = 1
    }

    /// <summary>Vertical anchoring of text in a shape.</summary>
    public enum MsoVerticalAnchor
    {
        msoAnchorTop = 1
    }

    /// <summary>Horizontal anchoring of text in a shape.</summary>
    public enum MsoHorizontalAnchor
    {
        msoAnchorNone = 1
    }

    /// <summary>Spreadsheet constants that the add-in reaches through this namespace.</summary>
    public enum XlConstants
    {
        /// <summary>Centred horizontal alignment.</summary>
        xlCenter = 1
    }
}
