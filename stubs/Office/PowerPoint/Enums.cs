// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// Presentation enumerations: only the members the add-in and the example host name are declared.

namespace Microsoft.Office.Interop.PowerPoint
{
    /// <summary>What the window's selection holds.</summary>
    public enum PpSelectionType
    {
        ppSelectionNone = 0,
        ppSelectionSlides = 1,
        ppSelectionShapes = 2,

        /// <summary>Text inside one shape, as while the user edits it.</summary>
        ppSelectionText = 3
    }

    /// <summary>The picture format of <see cref="Shape.Export"/>.</summary>
    public enum PpShapeFormat
    {
        ppShapeFormatPNG = 1
    }

    /// <summary>How <see cref="Shape.Export"/> sizes the picture: the stand-in always uses the shape's own size.</summary>
    public enum PpExportMode
    {
        ppRelativeToSlide = 1
    }

    /// <summary>The placeholders of a new slide.</summary>
    public enum PpSlideLayout
    {
        /// <summary>No placeholders.</summary>
        ppLayoutBlank = 12
    }
}
