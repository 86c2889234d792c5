// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// The word processor held in memory: an application with one document of characters (Document.cs),
// ranges, the selection and find (Range.cs), and tables (Tables.cs). Only the members the add-in and
// the example host call are declared.

using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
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

    /// <summary>
    /// The word processor. It starts with one new document, "Document1"; the host opens another with
    /// <c>Documents.Open</c>. It raises no events and runs no macros.
    /// </summary>
    public class Application
    {
        private readonly VBE vbe = new VBE();

        public Application()
        {
            Documents = new Documents(this);
            UndoRecord = new UndoRecord();
            ActiveDocument = new Document(this, "Document1");
        }

        public Documents Documents { get; private set; }

        /// <summary>The document being worked on.</summary>
        public Document ActiveDocument { get; internal set; }

        /// <summary>The active document's selection or insertion point.</summary>
        public Selection Selection
        {
            get { return new Selection(ActiveDocument); }
        }

        /// <summary>The undo stack, where several edits can be grouped into one step.</summary>
        public UndoRecord UndoRecord { get; private set; }

        /// <summary>The text the host shows in its status line.</summary>
        public string StatusBar { get; set; }

        /// <summary>The macro editor and its project of code modules.</summary>
        public VBE VBE
        {
            get { return vbe; }
        }

        /// <summary>The characters last copied, waiting to be pasted.</summary>
        internal List<Letter> Copied { get; set; }

        public float CentimetersToPoints(float Centimeters)
        {
            return Centimeters * 72 / 2.54f;
        }

        /// <summary>Runs a macro by name: the stand-in has no macro language, so it refuses.</summary>
        public object Run(string MacroName)
        {
            throw new NotSupportedException("The word processor stand-in runs no macros: " + MacroName);
        }

        /// <summary>True for the values callers pass to mean "no argument".</summary>
        internal static bool IsMissing(object value)
        {
            return value == null || value is Missing;
        }
    }

    /// <summary>The documents of the application; the last one opened is the active one.</summary>
    public class Documents
    {
        private readonly Application application;

        internal Documents(Application application)
        {
            this.application = application;
        }

        /// <summary>Opens a document that <see cref="Document.SaveAs"/> wrote.</summary>
        public Document Open(object FileName)
        {
            var document = new Document(application, string.Empty);
            document.Read(Path.GetFullPath(Convert.ToString(FileName)));
            return application.ActiveDocument = document;
        }
    }

    /// <summary>
    /// Groups edits into one undo step. The stand-in keeps no undo history, so a record only marks
    /// where its edits begin and end.
    /// </summary>
    public class UndoRecord
    {
        public void StartCustomRecord(object Name)
        {
        }

        public void EndCustomRecord()
        {
        }
    }

    /// <summary>A background task of the word processor; none is ever made.</summary>
    public interface Task
    {
    }

    /// <summary>A field in the text; the stand-in's documents hold none.</summary>
    public interface Field
    {
        /// <summary>The field's code.</summary>
        Range Code { get; }
    }

    /// <summary>A floating shape; the stand-in's documents hold none.</summary>
    public interface Shape
    {
        MsoShapeType Type { get; }

        string Name { get; }

        string AlternativeText { get; }
    }
}
