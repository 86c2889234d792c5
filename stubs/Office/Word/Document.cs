// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// A document: its characters, each with its font, its page setup, and its pages drawn as pictures.

using System;
using System.Collections.Generic;
using System.Drawing;
using DrawingFont = System.Drawing.Font;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;

namespace Microsoft.Office.Interop.Word
{
    /// <summary>
    /// One character of a document and its formatting. A paragraph ends with a paragraph mark '\r'
    /// or a table cell's end mark '\a', which holds the paragraph's formatting; a table row ends
    /// with a row end mark '\a' of its own.
    /// </summary>
    [Serializable]
    internal class Letter
    {
        public char C;
        public string FontName = "宋体";
        public float Size = 10.5f;
        public float Position;
        public float Spacing;
        public WdParagraphAlignment Alignment;
        public WdLineSpacing LineSpacingRule = WdLineSpacing.wdLineSpaceSingle;
        public float LineSpacing = 12;
        public WdTextOrientation Orientation;
        /// <summary>The cell this mark ends, if it ends one.</summary>
        public Cell Cell;
        /// <summary>The table whose row this mark ends, if it ends one.</summary>
        public Table Row;

        public Letter(char c)
        {
            C = c;
        }

        public bool EndsParagraph
        {
            get { return C == '\r' || C == '\a'; }
        }

        /// <summary>A character c formatted as this one.</summary>
        public Letter Like(char c)
        {
            var letter = (Letter)MemberwiseClone();
            letter.C = c;
            letter.Cell = null;
            letter.Row = null;
            return letter;
        }

        public Letter Clone()
        {
            return (Letter)MemberwiseClone();
        }
    }

    /// <summary>
    /// A document held in memory. It always ends with a paragraph mark. Saving writes the stand-in's
    /// own format (its characters and page setup, serialized), not a word processor's file.
    /// </summary>
    public class Document
    {
        internal readonly Application Application;
        internal List<Letter> Letters = new List<Letter> { new Letter('\r') };
        /// <summary>The selection; it moves with the text when others edit before it.</summary>
        internal readonly Range Sel;

        internal Document(Application application, string name)
        {
            Application = application;
            Name = name;
            Path = string.Empty;
            Sel = new Range(this, 0, 0);
            PageSetup = new PageSetup();
            ActiveWindow = new Window(this);
            Tables = new Tables();
        }

        /// <summary>"Document" and a number until the document is saved under a file name.</summary>
        public string Name { get; private set; }

        /// <summary>The folder the document was saved to; empty before it is saved.</summary>
        public string Path { get; private set; }

        /// <summary>The saved file's full path, or just the name before the document is saved.</summary>
        public string FullName
        {
            get { return Path.Length == 0 ? Name : System.IO.Path.Combine(Path, Name); }
        }

        public PageSetup PageSetup { get; private set; }

        public Window ActiveWindow { get; private set; }

        public Tables Tables { get; private set; }

        public Paragraphs Paragraphs
        {
            get { return Content.Paragraphs; }
        }

        public Characters Characters
        {
            get { return Content.Characters; }
        }

        /// <summary>The whole text of the document.</summary>
        public Range Content
        {
            get { return new Range(this, 0, Letters.Count); }
        }

        public bool EmbedTrueTypeFonts { get; set; }

        public bool SaveSubsetFonts { get; set; }

        public bool DoNotEmbedSystemFonts { get; set; }

        /// <summary>The text between two character positions; the whole document when both are missing.</summary>
        public Range Range([System.Runtime.InteropServices.Optional] object Start, [System.Runtime.InteropServices.Optional] object End)
        {
            return new Range(this, Application.IsMissing(Start) ? 0 : Convert.ToInt32(Start), Application.IsMissing(End) ? Letters.Count : Convert.ToInt32(End));
        }

        /// <summary>Writes the document to a file, which becomes its name and path.</summary>
        public void SaveAs(object FileName)
        {
            string file = System.IO.Path.GetFullPath(Convert.ToString(FileName));
            using (var stream = File.Create(file))
            {
                new BinaryFormatter().Serialize(stream, new object[] { Letters, PageSetup });
            }
            Path = System.IO.Path.GetDirectoryName(file);
            Name = System.IO.Path.GetFileName(file);
        }

        internal void Read(string file)
        {
            using (var stream = File.OpenRead(file))
            {
                var parts = (object[])new BinaryFormatter().Deserialize(stream);
                Letters = (List<Letter>)parts[0];
                PageSetup = (PageSetup)parts[1];
            }
            foreach (var letter in Letters.Where(l => l.Row != null))
            {
                letter.Row.Document = this;
            }
            Path = System.IO.Path.GetDirectoryName(file);
            Name = System.IO.Path.GetFileName(file);
        }

        internal string Text(int start, int end)
        {
            return new string(Letters.Skip(start).Take(end - start).Select(l => l.C).ToArray());
        }

        /// <summary>Characters of text formatted as the one before position at (or the first).</summary>
        internal List<Letter> Typed(int at, string text)
        {
            var like = Letters[Math.Max(0, Math.Min(at, Letters.Count) - 1)];
            return text.Select(like.Like).ToList();
        }

        /// <summary>
        /// Puts letters in place of the characters from start to end. The selection, unless it made
        /// the change itself, keeps to the text it held.
        /// </summary>
        internal void Replace(int start, int end, List<Letter> letters, Range by)
        {
            Letters.RemoveRange(start, end - start);
            Letters.InsertRange(start, letters);
            if (Letters.Count == 0 || Letters[Letters.Count - 1].C != '\r')
            {
                Letters.Add(new Letter('\r'));
            }
            Func<int, int> shift = p => p >= end ? p + letters.Count - (end - start) : Math.Min(p, start);
            if (by != Sel)
            {
                Sel.SetRange(shift(Sel.Start), shift(Sel.End));
            }
        }

        /// <summary>The start of the paragraph that holds position at.</summary>
        internal int ParagraphStart(int at)
        {
            int start = Math.Min(at, Letters.Count - 1);
            while (start > 0 && !Letters[start - 1].EndsParagraph)
            {
                start--;
            }
            return start;
        }

        /// <summary>The end mark of the paragraph that holds position at.</summary>
        internal Letter ParagraphMark(int at)
        {
            return Letters.Skip(Math.Min(at, Letters.Count - 1)).First(l => l.EndsParagraph);
        }

        /// <summary>
        /// Lays the text out on pages: lines as wide as the page's margins allow, as high as their
        /// largest font (or the paragraph's exact line spacing), centred when the paragraph is.
        /// Table rows' end marks take no room. Gives each page's characters with their places in points.
        /// </summary>
        internal List<List<KeyValuePair<Letter, PointF>>> Layout(Func<Letter, DrawingFont> fontOf)
        {
            var pages = new List<List<KeyValuePair<Letter, PointF>>> { new List<KeyValuePair<Letter, PointF>>() };
            float width = PageSetup.Width - PageSetup.LeftMargin - PageSetup.RightMargin;
            float height = PageSetup.Height - PageSetup.TopMargin - PageSetup.BottomMargin;
            float y = 0;
            var line = new List<KeyValuePair<Letter, float>>();
            float x = 0;
            using (var bitmap = new Bitmap(1, 1))
            using (var g = Graphics.FromImage(bitmap))
            {
                g.PageUnit = GraphicsUnit.Point;
                Action<Letter> endLine = mark =>
                {
                    float high = mark.LineSpacingRule == WdLineSpacing.wdLineSpaceExactly ? mark.LineSpacing
                        : line.Select(p => p.Key.Size).DefaultIfEmpty(mark.Size).Max() * 1.3f;
                    if (y + high > height && y > 0)
                    {
                        pages.Add(new List<KeyValuePair<Letter, PointF>>());
                        y = 0;
                    }
                    float indent = mark.Alignment == WdParagraphAlignment.wdAlignParagraphCenter ? (width - x) / 2 : 0;
                    pages[pages.Count - 1].AddRange(line.Select(p => new KeyValuePair<Letter, PointF>(p.Key,
                        new PointF(PageSetup.LeftMargin + indent + p.Value, PageSetup.TopMargin + y + high - p.Key.Size * 1.3f - p.Key.Position))));
                    y += high;
                    x = 0;
                    line.Clear();
                };
                for (int i = 0; i < Letters.Count; i++)
                {
                    var letter = Letters[i];
                    if (letter.Row != null)
                    {
                        continue;
                    }
                    if (letter.EndsParagraph)
                    {
                        endLine(letter);
                        continue;
                    }
                    float w = g.MeasureString(letter.C.ToString(), fontOf(letter), PointF.Empty, StringFormat.GenericTypographic).Width + letter.Spacing;
                    if (x + w > width && line.Count > 0)
                    {
                        endLine(ParagraphMark(i));
                    }
                    line.Add(new KeyValuePair<Letter, float>(letter, x));
                    x += w;
                }
            }
            return pages;
        }

        /// <summary>Runs use with the fonts of the letters, made once each and disposed after.</summary>
        internal T WithFonts<T>(Func<Func<Letter, DrawingFont>, T> use)
        {
            var fonts = new Dictionary<string, DrawingFont>();
            try
            {
                return use(l =>
                {
                    string key = l.FontName + "|" + l.Size;
                    DrawingFont font;
                    if (!fonts.TryGetValue(key, out font))
                    {
                        fonts[key] = font = new DrawingFont(l.FontName, Math.Max(1, l.Size), GraphicsUnit.Point);
                    }
                    return font;
                });
            }
            finally
            {
                foreach (var font in fonts.Values)
                {
                    font.Dispose();
                }
            }
        }

        /// <summary>Page number (from 1) drawn at 96 dots per inch, as a PNG picture.</summary>
        internal byte[] Draw(int number)
        {
            return WithFonts(fontOf =>
            {
                var page = Layout(fontOf)[number - 1];
                using (var bitmap = new Bitmap((int)(PageSetup.Width * 96 / 72), (int)(PageSetup.Height * 96 / 72)))
                {
                    bitmap.SetResolution(96, 96);
                    using (var g = Graphics.FromImage(bitmap))
                    {
                        g.Clear(Color.White);
                        g.PageUnit = GraphicsUnit.Point;
                        foreach (var placed in page)
                        {
                            g.DrawString(placed.Key.C.ToString(), fontOf(placed.Key), Brushes.Black, placed.Value, StringFormat.GenericTypographic);
                        }
                    }
                    using (var stream = new MemoryStream())
                    {
                        bitmap.Save(stream, ImageFormat.Png);
                        return stream.ToArray();
                    }
                }
            });
        }
    }

    /// <summary>The page's size and margins in points: A4, 72 pt margins at top and bottom, 90 pt at the sides.</summary>
    [Serializable]
    public class PageSetup
    {
        public PageSetup()
        {
            TopMargin = BottomMargin = 72;
            LeftMargin = RightMargin = 90;
        }

        public float TopMargin { get; set; }

        public float BottomMargin { get; set; }

        public float LeftMargin { get; set; }

        public float RightMargin { get; set; }

        /// <summary>Portrait (0) or landscape, which turns the page's long side across.</summary>
        public WdOrientation Orientation { get; set; }

        internal float Width
        {
            get { return Orientation == WdOrientation.wdOrientLandscape ? 841.9f : 595.3f; }
        }

        internal float Height
        {
            get { return Orientation == WdOrientation.wdOrientLandscape ? 595.3f : 841.9f; }
        }
    }

    public class Window
    {
        internal Window(Document document)
        {
            ActivePane = new Pane(document);
        }

        public Pane ActivePane { get; private set; }
    }

    public class Pane
    {
        private readonly Document document;

        internal Pane(Document document)
        {
            this.document = document;
        }

        public Pages Pages
        {
            get { return new Pages(document); }
        }
    }

    /// <summary>The laid-out pages, counted from 1.</summary>
    public class Pages
    {
        private readonly Document document;
        private readonly int count;

        internal Pages(Document document)
        {
            this.document = document;
            count = document.WithFonts(fontOf => document.Layout(fontOf).Count);
        }

        public int Count
        {
            get { return count; }
        }

        public Page this[int Index]
        {
            get
            {
                if (Index < 1 || Index > count)
                {
                    throw new ArgumentOutOfRangeException("Index", "The document has " + count + " pages.");
                }
                return new Page(document, Index);
            }
        }
    }

    public class Page
    {
        private readonly Document document;
        private readonly int number;

        internal Page(Document document, int number)
        {
            this.document = document;
            this.number = number;
        }

        /// <summary>The page drawn as a picture, as bytes: a PNG here, where Office gives an enhanced metafile.</summary>
        public object EnhMetaFileBits
        {
            get { return document.Draw(number); }
        }
    }
}
