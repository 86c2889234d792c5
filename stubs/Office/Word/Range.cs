// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// Stretches of a document's text, the selection, and what is read and done through them.

using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;

namespace Microsoft.Office.Interop.Word
{
    /// <summary>
    /// A stretch of text between two character positions. A range stays where it is when the text
    /// changes elsewhere; only the selection moves with the text.
    /// </summary>
    public class Range
    {
        internal readonly Document Document;
        private int start, end;

        internal Range(Document document, int start, int end)
        {
            Document = document;
            SetRange(start, end);
        }

        public int Start
        {
            get { return Math.Min(start, Document.Letters.Count); }
        }

        public int End
        {
            get { return Math.Min(end, Document.Letters.Count); }
        }

        /// <summary>The characters of the range; setting it replaces them, and the range then spans the new text.</summary>
        public string Text
        {
            get { return Document.Text(Start, End); }
            set
            {
                int at = Start;
                Document.Replace(at, End, Document.Typed(at, value ?? string.Empty), this);
                SetRange(at, at + (value ?? string.Empty).Length);
            }
        }

        /// <summary>A search in the range; a search that finds its text moves the range onto it.</summary>
        public Find Find
        {
            get { return new Find(this); }
        }

        public Font Font
        {
            get { return new Font(this); }
        }

        public ParagraphFormat ParagraphFormat
        {
            get { return new ParagraphFormat(this); }
        }

        /// <summary>The paragraphs the range touches; at an insertion point, the one that holds it.</summary>
        internal Paragraphs Paragraphs
        {
            get { return new Paragraphs(this); }
        }

        /// <summary>Each character of the range as a range of its own.</summary>
        internal Characters Characters
        {
            get { return new Characters(this); }
        }

        /// <summary>The direction of the text in the range's paragraphs (in a table, its cells').</summary>
        public WdTextOrientation Orientation
        {
            get { return Paragraphs[1].Mark.Orientation; }
            set { Paragraphs.Marks.ToList().ForEach(m => m.Orientation = value); }
        }

        public void SetRange(int Start, int End)
        {
            start = Math.Max(0, Math.Min(Start, Document.Letters.Count));
            end = Math.Max(start, Math.Min(End, Document.Letters.Count));
        }

        /// <summary>Moves the end to the end of the document: Unit is wdStory, the one unit callers give.</summary>
        public int MoveEnd(object Unit)
        {
            int old = End;
            SetRange(Start, Document.Letters.Count);
            return End - old;
        }

        /// <summary>Makes the range an insertion point at its end: Direction is wdCollapseEnd, the one direction callers give.</summary>
        public void Collapse(object Direction)
        {
            SetRange(End, End);
        }

        /// <summary>Inserts text at the start; the range grows to hold it.</summary>
        public void InsertBefore(string Text)
        {
            int at = Start, length = End - at;
            Document.Replace(at, at, Document.Typed(at, Text), this);
            SetRange(at, at + Text.Length + length);
        }

        public void Select()
        {
            Document.Sel.SetRange(Start, End);
        }

        internal IEnumerable<Letter> Letters
        {
            get { return Document.Letters.Skip(Start).Take(End - Start); }
        }
    }

    /// <summary>
    /// The current selection or insertion point of the active document. The insertion point never
    /// passes the document's last paragraph mark.
    /// </summary>
    public class Selection
    {
        private readonly Document document;

        internal Selection(Document document)
        {
            this.document = document;
        }

        private Range Sel
        {
            get { return document.Sel; }
        }

        public WdSelectionType Type
        {
            get { return Sel.Start == Sel.End ? WdSelectionType.wdSelectionIP : WdSelectionType.wdSelectionNormal; }
        }

        public Range Range
        {
            get { return new Range(document, Sel.Start, Sel.End); }
        }

        public string Text
        {
            get { return Sel.Text; }
        }

        public Paragraphs Paragraphs
        {
            get { return Sel.Paragraphs; }
        }

        public Characters Characters
        {
            get { return Sel.Characters; }
        }

        /// <summary>The table cells the selection touches.</summary>
        public Cells Cells
        {
            get { return new Cells(Sel.Paragraphs.Marks.Where(m => m.Cell != null).Select(m => m.Cell).ToList()); }
        }

        public Font Font
        {
            get { return Sel.Font; }
        }

        public ParagraphFormat ParagraphFormat
        {
            get { return Sel.ParagraphFormat; }
        }

        /// <summary>A search from the selection; a search that finds its text selects it.</summary>
        public Find Find
        {
            get { return Sel.Find; }
        }

        /// <summary>A fact about the selection: whether it starts in a table.</summary>
        public object Information(WdInformation Type)
        {
            var mark = document.ParagraphMark(Sel.Start);
            return mark.Cell != null || mark.Row != null;
        }

        /// <summary>Types text in place of the selection, formatted as the character before it; the insertion point follows it.</summary>
        public void TypeText(string Text)
        {
            int at = Sel.Start;
            document.Replace(at, Sel.End, document.Typed(at, Text), Sel);
            Sel.SetRange(at + Text.Length, at + Text.Length);
        }

        public void TypeParagraph()
        {
            TypeText("\r");
        }

        /// <summary>
        /// Moves the insertion point Count characters right. A selection first collapses to its
        /// end, which counts as one move. A table row's end mark is stepped over.
        /// </summary>
        public int MoveRight(object Unit, object Count)
        {
            int count = Convert.ToInt32(Count), last = document.Letters.Count - 1;
            int at = Math.Min(Sel.End, last), moved = Sel.Start == Sel.End ? 0 : 1;
            for (; moved < count && at < last; moved++)
            {
                at += document.Letters[at + 1].Row != null && at + 1 < last ? 2 : 1;
            }
            Sel.SetRange(at, at);
            return moved;
        }

        /// <summary>Moves the insertion point Count characters left; a selection first collapses to its start.</summary>
        public int MoveLeft(object Unit, object Count)
        {
            int count = Convert.ToInt32(Count);
            int at = Sel.Start, moved = Sel.Start == Sel.End ? 0 : 1;
            for (; moved < count && at > 0; moved++)
            {
                at--;
            }
            Sel.SetRange(at, at);
            return moved;
        }

        /// <summary>Keeps the selected characters for Paste.</summary>
        public void Copy()
        {
            document.Application.Copied = Sel.Letters.Select(l => l.Clone()).ToList();
        }

        /// <summary>Puts the characters last copied in place of the selection.</summary>
        public void Paste()
        {
            var copied = (document.Application.Copied ?? new List<Letter>()).Select(l => l.Clone()).ToList();
            int at = Sel.Start;
            document.Replace(at, Sel.End, copied, Sel);
            Sel.SetRange(at + copied.Count, at + copied.Count);
        }
    }

    /// <summary>Paragraphs, counted from 1.</summary>
    public class Paragraphs : IEnumerable
    {
        private readonly List<Paragraph> paragraphs = new List<Paragraph>();

        internal Paragraphs(Range range)
        {
            var letters = range.Document.Letters;
            for (int start = 0, end = 0; end < letters.Count; end++)
            {
                if (!letters[end].EndsParagraph)
                {
                    continue;
                }
                if (end >= range.Start && (start < range.End || start <= range.Start))
                {
                    paragraphs.Add(new Paragraph(range.Document, start, end + 1));
                }
                start = end + 1;
            }
        }

        public int Count
        {
            get { return paragraphs.Count; }
        }

        public Paragraph this[int Index]
        {
            get { return paragraphs[Index - 1]; }
        }

        internal IEnumerable<Letter> Marks
        {
            get { return paragraphs.Select(p => p.Mark); }
        }

        public IEnumerator GetEnumerator()
        {
            return paragraphs.GetEnumerator();
        }
    }

    /// <summary>A paragraph; its end mark holds its formatting.</summary>
    public class Paragraph
    {
        private readonly Document document;
        private readonly int start, end;

        internal Paragraph(Document document, int start, int end)
        {
            this.document = document;
            this.start = start;
            this.end = end;
        }

        public Range Range
        {
            get { return new Range(document, start, end); }
        }

        public WdLineSpacing LineSpacingRule
        {
            get { return Mark.LineSpacingRule; }
            set { Mark.LineSpacingRule = value; }
        }

        /// <summary>The line height in points, used when the rule is exact.</summary>
        public float LineSpacing
        {
            get { return Mark.LineSpacing; }
            set { Mark.LineSpacing = value; }
        }

        internal Letter Mark
        {
            get { return document.Letters[end - 1]; }
        }
    }

    /// <summary>The characters of a range, each a range of one character.</summary>
    public class Characters : IEnumerable
    {
        private readonly Range range;

        internal Characters(Range range)
        {
            this.range = range;
        }

        public IEnumerator GetEnumerator()
        {
            return Enumerable.Range(range.Start, range.End - range.Start).Select(i => new Range(range.Document, i, i + 1)).GetEnumerator();
        }
    }

    /// <summary>The font of a range's characters: reading gives the first character's, setting sets them all.</summary>
    public class Font
    {
        private readonly Range range;

        internal Font(Range range)
        {
            this.range = range;
        }

        private Letter First
        {
            get { return range.Document.Letters[Math.Min(range.Start, range.Document.Letters.Count - 1)]; }
        }

        public float Size
        {
            get { return First.Size; }
            set { range.Letters.ToList().ForEach(l => l.Size = value); }
        }

        public string Name
        {
            get { return First.FontName; }
            set { range.Letters.ToList().ForEach(l => l.FontName = value); }
        }

        /// <summary>Raise (positive) or lowering (negative) of the text, in points.</summary>
        public float Position
        {
            get { return First.Position; }
            set { range.Letters.ToList().ForEach(l => l.Position = value); }
        }

        /// <summary>Extra space between characters, in points.</summary>
        public float Spacing
        {
            get { return First.Spacing; }
            set { range.Letters.ToList().ForEach(l => l.Spacing = value); }
        }
    }

    /// <summary>The formatting of the paragraphs a range touches: reading gives the first's, setting sets them all.</summary>
    public class ParagraphFormat
    {
        private readonly Range range;

        internal ParagraphFormat(Range range)
        {
            this.range = range;
        }

        public WdParagraphAlignment Alignment
        {
            get { return range.Paragraphs[1].Mark.Alignment; }
            set { range.Paragraphs.Marks.ToList().ForEach(m => m.Alignment = value); }
        }

        public WdLineSpacing LineSpacingRule
        {
            get { return range.Paragraphs[1].Mark.LineSpacingRule; }
            set { range.Paragraphs.Marks.ToList().ForEach(m => m.LineSpacingRule = value); }
        }
    }

    /// <summary>
    /// A search, and optionally a replacement, in a range or from the selection. A range that spans
    /// text is searched within; an insertion point searches on to the end of the document and, with
    /// wdFindContinue, on from its start. The search ignores case unless MatchCase is set; the other
    /// Match options are kept but change nothing.
    /// </summary>
    public class Find
    {
        private readonly Range range;

        internal Find(Range range)
        {
            this.range = range;
            Text = string.Empty;
            Replacement = new Replacement();
            Forward = true;
        }

        private string findText;

        /// <summary>The text to find: as in Word, one longer than 255 characters is refused.</summary>
        public string Text
        {
            get { return findText; }
            set { findText = value.Length <= 255 ? value : throw new COMException("The string parameter is too long."); }
        }

        public Replacement Replacement { get; private set; }

        public bool Forward { get; set; }

        public WdFindWrap Wrap { get; set; }

        public bool Format { get; set; }

        public bool MatchCase { get; set; }

        public bool MatchWholeWord { get; set; }

        public bool MatchByte { get; set; }

        public bool MatchWildcards { get; set; }

        public bool MatchSoundsLike { get; set; }

        public bool MatchAllWordForms { get; set; }

        public void ClearFormatting()
        {
        }

        /// <summary>
        /// Runs the search; true when the text was found. Without a replacement the searched range
        /// (or the selection) moves onto the first match; wdReplaceAll replaces every match.
        /// MatchCase, when given, is kept as the search's; MatchWildcards is accepted and ignored: callers give False.
        /// </summary>
        public bool Execute([Optional] object FindText, [Optional] object MatchCase, [Optional] object MatchWildcards,
            [Optional] object ReplaceWith, [Optional] object Replace)
        {
            Text = Application.IsMissing(FindText) ? Text : Convert.ToString(FindText);
            Replacement.Text = Application.IsMissing(ReplaceWith) ? Replacement.Text : Convert.ToString(ReplaceWith);
            this.MatchCase = Application.IsMissing(MatchCase) ? this.MatchCase : Convert.ToBoolean(MatchCase);
            if (string.IsNullOrEmpty(Text))
            {
                return false;
            }
            var document = range.Document;
            var pick = new Regex(Regex.Escape(Text), this.MatchCase ? RegexOptions.None : RegexOptions.IgnoreCase);
            int from = range.Start, to = range.Start == range.End ? document.Letters.Count : range.End;
            bool wrap = range.Start == range.End && Wrap == WdFindWrap.wdFindContinue;
            string text = document.Text(0, document.Letters.Count);
            var matches = pick.Matches(text).Cast<Match>().Where(m => m.Length > 0 && (wrap || m.Index >= from && m.Index + m.Length <= to)).ToList();
            if (!Application.IsMissing(Replace) && (WdReplace)Convert.ToInt32(Replace) == WdReplace.wdReplaceAll)
            {
                foreach (var match in Enumerable.Reverse(matches))
                {
                    document.Replace(match.Index, match.Index + match.Length, document.Typed(match.Index + 1, Replacement.Text), range);
                }
                return matches.Count > 0;
            }
            var found = matches.FirstOrDefault(m => m.Index >= from) ?? matches.FirstOrDefault();
            if (found != null)
            {
                range.SetRange(found.Index, found.Index + found.Length);
            }
            return found != null;
        }
    }

    public class Replacement
    {
        public Replacement()
        {
            Text = string.Empty;
        }

        public string Text { get; set; }

        public void ClearFormatting()
        {
        }
    }
}
