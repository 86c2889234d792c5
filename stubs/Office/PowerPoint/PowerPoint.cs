// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// The presentation program's object model as contracts only: the add-in's PowerPoint part has
// no host yet, so nothing here is implemented. Only the members the add-in uses are declared.

using System.Collections;
using System.Runtime.InteropServices;
using Microsoft.Office.Core;
using Microsoft.Vbe.Interop;

namespace Microsoft.Office.Interop.PowerPoint
{
    public enum PpSelectionType
    {
        ppSelectionNone = 0,
        ppSelectionSlides = 1,
        ppSelectionShapes = 2,
        ppSelectionText = 3
    }

    public enum PpShapeFormat
    {
        ppShapeFormatPNG = 1
    }

    public enum PpExportMode
    {
        ppRelativeToSlide = 1
    }

    /// <summary>The presentation program.</summary>
    public interface Application
    {
        DocumentWindow ActiveWindow { get; }

        Presentation ActivePresentation { get; }

        Presentations Presentations { get; }

        VBE VBE { get; }

        /// <summary>Runs a macro by name.</summary>
        object Run(string MacroName);
    }

    public interface Presentations
    {
        Presentation Open(string FileName, MsoTriState ReadOnly = MsoTriState.msoFalse,
            MsoTriState Untitled = MsoTriState.msoFalse, MsoTriState WithWindow = MsoTriState.msoTrue);
    }

    public interface Presentation
    {
        string Name { get; }

        string FullName { get; }

        Slides Slides { get; }

        PageSetup PageSetup { get; }

        void Close();
    }

    public interface PageSetup
    {
        float SlideWidth { get; }

        float SlideHeight { get; }
    }

    /// <summary>A window showing a presentation.</summary>
    public interface DocumentWindow
    {
        View View { get; }

        Selection Selection { get; }
    }

    public interface View
    {
        /// <summary>The slide shown.</summary>
        Slide Slide { get; }

        void GotoSlide(int Index);
    }

    public interface Selection
    {
        PpSelectionType Type { get; }

        ShapeRange ShapeRange { get; }

        SlideRange SlideRange { get; }

        TextRange TextRange { get; }
    }

    /// <summary>Selected shapes, counted from 1.</summary>
    public interface ShapeRange : IEnumerable
    {
        int Count { get; }

        Shape this[object Index] { get; }
    }

    /// <summary>Slides, counted from 1.</summary>
    public interface SlideRange : IEnumerable
    {
        int Count { get; }
    }

    /// <summary>The slides of a presentation, counted from 1.</summary>
    public interface Slides : IEnumerable
    {
        int Count { get; }

        Slide this[object Index] { get; }

        /// <summary>All the slides as one range.</summary>
        SlideRange Range([Optional] object Index);

        /// <summary>Pastes copied slides after the last one.</summary>
        SlideRange Paste([Optional] object Index);
    }

    public interface Slide
    {
        int SlideIndex { get; }

        int SlideNumber { get; }

        Shapes Shapes { get; }

        /// <summary>The slide's design template.</summary>
        Design Design { get; set; }

        /// <summary>Writes the slide to a picture file of the named graphics format ("png").</summary>
        void Export(string FileName, string FilterName, int ScaleWidth = 0, int ScaleHeight = 0);

        void Copy();

        void Select();
    }

    /// <summary>A design template.</summary>
    public interface Design
    {
    }

    /// <summary>The shapes on a slide.</summary>
    public interface Shapes : IEnumerable
    {
        Shape this[object Index] { get; }

        Shape AddPicture(string FileName, MsoTriState LinkToFile, MsoTriState SaveWithDocument, float Left, float Top,
            float Width = -1, float Height = -1);

        Shape AddMediaObject2(string FileName, MsoTriState LinkToFile, MsoTriState SaveWithDocument, float Left, float Top,
            float Width = -1, float Height = -1);

        Shape AddTextbox(MsoTextOrientation Orientation, float Left, float Top, float Width, float Height);

        Shape AddShape(MsoAutoShapeType Type, float Left, float Top, float Width, float Height);
    }

    /// <summary>The shapes of a group.</summary>
    public interface GroupShapes : IEnumerable
    {
    }

    public interface Shape
    {
        MsoShapeType Type { get; }

        string Name { get; set; }

        float Left { get; set; }

        float Top { get; set; }

        float Width { get; set; }

        float Height { get; set; }

        bool HasTextFrame { get; }

        TextFrame TextFrame { get; }

        GroupShapes GroupItems { get; }

        FillFormat Fill { get; }

        LineFormat Line { get; }

        /// <summary>Writes the shape to a picture file.</summary>
        void Export(string PathName, PpShapeFormat Filter, int ScaleWidth = 0, int ScaleHeight = 0,
            PpExportMode ExportMode = PpExportMode.ppRelativeToSlide);

        void Copy();

        void Delete();
    }

    public interface TextFrame
    {
        TextRange TextRange { get; }

        bool AutoSize { get; set; }

        MsoVerticalAnchor VerticalAnchor { get; set; }

        MsoHorizontalAnchor HorizontalAnchor { get; set; }
    }

    public interface TextRange
    {
        string Text { get; set; }

        Font Font { get; }

        void Copy();
    }

    public interface Font
    {
        float Size { get; set; }
    }

    public interface FillFormat
    {
        ColorFormat ForeColor { get; }

        /// <summary>Fills the shape with a picture file.</summary>
        void UserPicture(string PictureFile);
    }

    public interface ColorFormat
    {
        /// <summary>The colour as an RGB number (red in the low byte).</summary>
        int RGB { get; set; }
    }

    public interface LineFormat
    {
        MsoTriState Visible { get; set; }
    }
}
