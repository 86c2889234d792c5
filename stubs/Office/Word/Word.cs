// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// The word processor's object model as contracts only: the add-in's Word part has no host yet,
// so nothing here is implemented. Only the members the add-in uses are declared.

using System.Collections;
using System.Runtime.InteropServices;
using Microsoft.Office.Core;
using Microsoft.Vbe.Interop;

namespace Microsoft.Office.Interop.Word
{
    public enum WdSelectionType
    {
        wdNoSelection = 0,
        wdSelectionIP = 1,
        wdSelectionNormal = 2,
        wdSelectionShape = 3,
        wdSelectionInlineShape = 4
    }

    public enum WdUnits
    {
        wdCharacter = 1,
        wdStory = 2
    }

    public enum WdInformation
    {
        wdWithInTable = 1
    }

    public enum WdCollapseDirection
    {
        wdCollapseEnd = 1
    }

    public enum WdFindWrap
    {
        wdFindStop = 0,
        wdFindContinue = 1
    }

    public enum WdReplace
    {
        wdReplaceAll = 1
    }

    public enum WdDefaultTableBehavior
    {
        wdWord9TableBehavior = 1
    }

    public enum WdAutoFitBehavior
    {
        wdAutoFitFixed = 1
    }

    public enum WdParagraphAlignment
    {
        wdAlignParagraphCenter = 1,
        wdAlignParagraphDistribute = 2
    }

    public enum WdLineSpacing
    {
        wdLineSpaceSingle = 1,
        wdLineSpaceExactly = 2
    }

    public enum WdOrientation
    {
        wdOrientLandscape = 1
    }

    public enum WdTextOrientation
    {
        wdTextOrientationUpward = 1,
        wdTextOrientationDownward = 2
    }

    public enum WdRowAlignment
    {
        wdAlignRowCenter = 1
    }

    /// <summary>The word processor.</summary>
    public interface Application
    {
        Document ActiveDocument { get; }

        Selection Selection { get; }

        /// <summary>The undo stack, where several edits can be grouped into one step.</summary>
        UndoRecord UndoRecord { get; }

        string StatusBar { get; set; }

        VBE VBE { get; }

        float CentimetersToPoints(float Centimeters);

        /// <summary>Runs a macro by name.</summary>
        object Run(string MacroName);
    }

    /// <summary>Groups edits into one undo step.</summary>
    public interface UndoRecord
    {
        void StartCustomRecord([Optional] object Name);

        void EndCustomRecord();
    }

    /// <summary>A background task of the word processor.</summary>
    public interface Task
    {
    }

    public interface Document
    {
        string Name { get; }

        string Path { get; }

        string FullName { get; }

        PageSetup PageSetup { get; }

        Window ActiveWindow { get; }

        Tables Tables { get; }

        Paragraphs Paragraphs { get; }

        /// <summary>The whole text of the document.</summary>
        Range Content { get; }

        bool EmbedTrueTypeFonts { get; set; }

        bool SaveSubsetFonts { get; set; }

        bool DoNotEmbedSystemFonts { get; set; }

        /// <summary>The text between two character positions; the whole document when both are missing.</summary>
        Range Range([Optional] object Start, [Optional] object End);
    }

    public interface PageSetup
    {
        float TopMargin { get; set; }

        float BottomMargin { get; set; }

        float LeftMargin { get; set; }

        float RightMargin { get; set; }

        WdOrientation Orientation { get; set; }
    }

    public interface Window
    {
        Pane ActivePane { get; }
    }

    public interface Pane
    {
        Pages Pages { get; }
    }

    /// <summary>The laid-out pages, counted from 1.</summary>
    public interface Pages : IEnumerable
    {
        int Count { get; }

        Page this[int Index] { get; }
    }

    public interface Page
    {
        /// <summary>The page drawn as an enhanced metafile, as bytes.</summary>
        object EnhMetaFileBits { get; }
    }

    /// <summary>The current selection or insertion point.</summary>
    public interface Selection
    {
        WdSelectionType Type { get; }

        Range Range { get; }

        string Text { get; }

        Paragraphs Paragraphs { get; }

        Cells Cells { get; }

        Font Font { get; }

        ParagraphFormat ParagraphFormat { get; }

        Find Find { get; }

        /// <summary>A fact about the selection, such as whether it lies in a table.</summary>
        object Information(WdInformation Type);

        void TypeText(string Text);

        void TypeParagraph();

        int MoveRight([Optional] object Unit, [Optional] object Count, [Optional] object Extend);

        int MoveLeft([Optional] object Unit, [Optional] object Count, [Optional] object Extend);

        void Copy();

        void Paste();
    }

    /// <summary>A stretch of text between two character positions.</summary>
    public interface Range
    {
        int Start { get; }

        int End { get; }

        string Text { get; set; }

        Find Find { get; }

        Font Font { get; }

        ParagraphFormat ParagraphFormat { get; }

        WdTextOrientation Orientation { get; set; }

        void SetRange(int Start, int End);

        int MoveEnd([Optional] object Unit, [Optional] object Count);

        void Collapse([Optional] object Direction);

        void InsertBefore(string Text);

        void Select();
    }

    /// <summary>Paragraphs, counted from 1.</summary>
    public interface Paragraphs : IEnumerable
    {
        int Count { get; }

        Paragraph this[int Index] { get; }
    }

    public interface Paragraph
    {
        Range Range { get; }
    }

    public interface Font
    {
        float Size { get; set; }

        string Name { get; set; }

        /// <summary>Raise (positive) or lowering (negative) of the text, in points.</summary>
        float Position { get; set; }

        /// <summary>Extra space between characters, in points.</summary>
        float Spacing { get; set; }
    }

    public interface ParagraphFormat
    {
        WdParagraphAlignment Alignment { get; set; }

        WdLineSpacing LineSpacingRule { get; set; }
    }

    /// <summary>A search, and optionally a replacement, in a range or the selection.</summary>
    public interface Find
    {
        string Text { get; set; }

        Replacement Replacement { get; }

        bool Forward { get; set; }

        WdFindWrap Wrap { get; set; }

        bool Format { get; set; }

        bool MatchCase { get; set; }

        bool MatchWholeWord { get; set; }

        bool MatchByte { get; set; }

        bool MatchWildcards { get; set; }

        bool MatchSoundsLike { get; set; }

        bool MatchAllWordForms { get; set; }

        void ClearFormatting();

        /// <summary>Runs the search; true when the text was found.</summary>
        bool Execute([Optional] object FindText, [Optional] object MatchCase, [Optional] object MatchWildcards,
            [Optional] object ReplaceWith, [Optional] object Replace);
    }

    public interface Replacement
    {
        string Text { get; set; }

        void ClearFormatting();
    }

    public interface Tables
    {
        Table Add(Range Range, int NumRows, int NumColumns, [Optional] object DefaultTableBehavior, [Optional] object AutoFitBehavior);
    }

    public interface Table
    {
        Borders Borders { get; }

        Rows Rows { get; }

        Range Range { get; }
    }

    public interface Borders
    {
        int OutsideLineStyle { get; set; }
    }

    public interface Rows
    {
        WdRowAlignment Alignment { get; set; }
    }

    /// <summary>Table cells, counted from 1.</summary>
    public interface Cells
    {
        Cell this[int Index] { get; }
    }

    public interface Cell
    {
        float Width { get; set; }

        float Height { get; set; }

        int VerticalAlignment { get; set; }

        void Select();
    }

    /// <summary>A field in the text.</summary>
    public interface Field
    {
        /// <summary>The field's code.</summary>
        Range Code { get; }
    }

    /// <summary>A floating shape.</summary>
    public interface Shape
    {
        MsoShapeType Type { get; }

        string Name { get; }

        string AlternativeText { get; }
    }
}
