// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// A presentation, its slides, and the stand-in's own file format.

using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Linq;

namespace Microsoft.Office.Interop.PowerPoint
{
    /// <summary>
    /// A presentation held in memory. SaveAs writes it in the stand-in's own format, an XML file
    /// that holds each slide's shapes with their pictures; Open reads only that format (no .pptx).
    /// </summary>
    public sealed class Presentation
    {
        private readonly Slides slides;
        private readonly PageSetup pageSetup = new PageSetup();

        internal Presentation(Application application, string name)
        {
            Application = application;
            Name = name;
            Path = string.Empty;
            slides = new Slides(this);
        }

        internal Application Application { get; private set; }

        /// <summary>"Presentation" and a number until the presentation is saved or opened from a file.</summary>
        public string Name { get; private set; }

        /// <summary>The folder of the presentation's file; empty before it is saved.</summary>
        internal string Path { get; private set; }

        /// <summary>The file's full path, or just the name before the presentation is saved.</summary>
        public string FullName
        {
            get { return Path.Length == 0 ? Name : System.IO.Path.Combine(Path, Name); }
        }

        public Slides Slides
        {
            get { return slides; }
        }

        public PageSetup PageSetup
        {
            get { return pageSetup; }
        }

        /// <summary>Closes the presentation without saving. Callers close only presentations opened without the window, which the stand-in keeps no list of.</summary>
        public void Close()
        {
        }

        /// <summary>Writes the presentation to a file, which becomes its name and path.</summary>
        public void SaveAs(string FileName)
        {
            string file = System.IO.Path.GetFullPath(FileName);
            var root = new XElement("presentation",
                slides.Cast<Slide>().Select(slide => new XElement("slide", new XAttribute("lastShapeId", slide.LastShapeId),
                    slide.Shapes.Cast<Shape>().Select(shape => shape.ToXml()))));
            using (var stream = File.Create(file))
            {
                root.Save(stream);
            }
            Path = System.IO.Path.GetDirectoryName(file);
            Name = System.IO.Path.GetFileName(file);
        }

        /// <summary>Reads a presentation that SaveAs wrote.</summary>
        internal static Presentation Read(Application application, string file)
        {
            XElement root;
            using (var stream = File.OpenRead(file))
            {
                root = XElement.Load(stream);
            }
            var presentation = new Presentation(application, System.IO.Path.GetFileName(file));
            presentation.Path = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(file));
            foreach (XElement element in root.Elements("slide"))
            {
                presentation.slides.Insert(presentation.slides.Count + 1, Slide.FromXml(presentation, element));
            }
            return presentation;
        }
    }

    /// <summary>The size of the slides in points: 960 by 540 (16:9).</summary>
    public sealed class PageSetup
    {
        internal PageSetup()
        {
        }

        public float SlideWidth
        {
            get { return 960; }
        }

        public float SlideHeight
        {
            get { return 540; }
        }
    }

    /// <summary>A design template: the stand-in keeps the one a slide is given, and draws none.</summary>
    public sealed class Design
    {
        internal Design()
        {
        }
    }

    /// <summary>The slides of a presentation, counted from 1. The window shows the first slide added to a presentation it shows without slides.</summary>
    public sealed class Slides : IEnumerable
    {
        private readonly Presentation presentation;
        private readonly List<Slide> slides = new List<Slide>();

        internal Slides(Presentation presentation)
        {
            this.presentation = presentation;
        }

        public int Count
        {
            get { return slides.Count; }
        }

        public Slide this[object Index]
        {
            get { return slides[Position(Index, slides.Count, "slide") - 1]; }
        }

        /// <summary>The slides at the positions given (one number or an array of them), or all of them.</summary>
        public SlideRange Range([Optional] object Index)
        {
            if (Index == null || Index is System.Reflection.Missing)
            {
                return new SlideRange(slides);
            }
            var positions = Index as Array ?? new[] { Index };
            return new SlideRange(positions.Cast<object>().Select(position => this[position]).ToList());
        }

        /// <summary>Adds an empty slide at a position counted from 1.</summary>
        /// <param name="Layout">Accepted and ignored: every slide starts without placeholders.</param>
        public Slide Add(int Index, PpSlideLayout Layout)
        {
            return Insert(Index, new Slide(presentation));
        }

        /// <summary>Pastes the copied slide at a position counted from 1, or after the last slide.</summary>
        public SlideRange Paste([Optional] object Index)
        {
            var copied = presentation.Application.Clipboard as Slide;
            if (copied == null)
            {
                throw new InvalidOperationException("No slide has been copied.");
            }
            int position = Index == null || Index is System.Reflection.Missing ? slides.Count + 1 : Convert.ToInt32(Index);
            return new SlideRange(new List<Slide> { Insert(position, copied.CopyTo(presentation)) });
        }

        public IEnumerator GetEnumerator()
        {
            return slides.ToArray().GetEnumerator();
        }

        internal int IndexOf(Slide slide)
        {
            return slides.IndexOf(slide);
        }

        internal Slide Insert(int position, Slide slide)
        {
            Position(position, slides.Count + 1, "slide");
            slides.Insert(position - 1, slide);
            DocumentWindow window = presentation.Application.ActiveWindow;
            if (window.Presentation == presentation && window.Slide == null)
            {
                window.Slide = slide;
            }
            return slide;
        }

        /// <summary>A position counted from 1 of a slide or shape, checked against how many there are.</summary>
        internal static int Position(object index, int count, string what)
        {
            int position = Convert.ToInt32(index);
            if (position < 1 || position > count)
            {
                throw new ArgumentOutOfRangeException("Index", "There is no " + what + " " + position + ".");
            }
            return position;
        }
    }

    /// <summary>A slide: its shapes, drawn in order on a white page.</summary>
    public sealed class Slide
    {
        private readonly Shapes shapes;

        internal Slide(Presentation presentation)
        {
            Presentation = presentation;
            shapes = new Shapes(this);
        }

        internal Presentation Presentation { get; private set; }

        /// <summary>The number of the last shape made on the slide, which names the next one.</summary>
        internal int LastShapeId { get; set; }

        /// <summary>The slide's position, counted from 1.</summary>
        public int SlideIndex
        {
            get { return Presentation.Slides.IndexOf(this) + 1; }
        }

        /// <summary>The number shown on the slide: its position.</summary>
        public int SlideNumber
        {
            get { return SlideIndex; }
        }

        public Shapes Shapes
        {
            get { return shapes; }
        }

        public Design Design { get; set; }

        /// <summary>
        /// Writes the slide as a PNG picture at 96 pixels to the inch: 1280 by 720 for a 960 by 540
        /// point slide. Callers give FilterName png and no scale (0).
        /// </summary>
        public void Export(string FileName, string FilterName, int ScaleWidth = 0, int ScaleHeight = 0)
        {
            PageSetup page = Presentation.PageSetup;
            int width = (int)Math.Round(page.SlideWidth * Pictures.PixelsPerPoint);
            int height = (int)Math.Round(page.SlideHeight * Pictures.PixelsPerPoint);
            using (var bitmap = new Bitmap(width, height))
            {
                using (Graphics g = Graphics.FromImage(bitmap))
                {
                    g.Clear(Color.White);
                    g.ScaleTransform(width / page.SlideWidth, height / page.SlideHeight);
                    foreach (Shape shape in shapes)
                    {
                        shape.Draw(g);
                    }
                }
                Pictures.Save(bitmap, FileName);
            }
        }

        /// <summary>Copies the slide to the program's clipboard.</summary>
        public void Copy()
        {
            Presentation.Application.Clipboard = CopyTo(null);
        }

        /// <summary>Selects the slide, which the window then shows; it must be of the presentation shown.</summary>
        public void Select()
        {
            new SlideRange(new List<Slide> { this }).Select();
        }

        /// <summary>A copy of the slide, with copies of its shapes under the same names, for a presentation.</summary>
        internal Slide CopyTo(Presentation target)
        {
            return FromXml(target ?? Presentation, new XElement("slide", new XAttribute("lastShapeId", LastShapeId), shapes.Cast<Shape>().Select(shape => shape.ToXml())));
        }

        internal static Slide FromXml(Presentation presentation, XElement element)
        {
            var slide = new Slide(presentation) { LastShapeId = (int)element.Attribute("lastShapeId") };
            foreach (XElement shape in element.Elements("shape"))
            {
                slide.shapes.Insert(Shape.FromXml(shape));
            }
            return slide;
        }
    }
}
