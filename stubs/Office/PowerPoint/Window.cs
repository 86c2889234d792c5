// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// The window onto the active presentation: the slide shown, the selection, and pasting.

using System;
using System.Collections;
using System.Collections.Generic;
using Microsoft.Office.Core;

namespace Microsoft.Office.Interop.PowerPoint
{
    /// <summary>The window that shows the active presentation, one slide at a time. Nothing is drawn.</summary>
    public sealed class DocumentWindow
    {
        private readonly Application application;
        private readonly View view;
        private readonly Selection selection;

        internal DocumentWindow(Application application)
        {
            this.application = application;
            view = new View(this);
            selection = new Selection(this);
        }

        public View View
        {
            get { return view; }
        }

        public Selection Selection
        {
            get { return selection; }
        }

        /// <summary>The presentation shown; null when none is.</summary>
        internal Presentation Presentation { get; private set; }

        /// <summary>The slide shown; null when the presentation has none.</summary>
        internal Slide Slide { get; set; }

        /// <summary>Shows a presentation (or none) from its first slide, with nothing selected.</summary>
        internal void Show(Presentation presentation)
        {
            Presentation = presentation;
            Slide = presentation != null && presentation.Slides.Count > 0 ? presentation.Slides[1] : null;
            selection.Unselect();
        }

        /// <summary>
        /// Pastes what was copied last: a slide after the slide shown; shapes, or text as a new text
        /// box, onto the slide shown, where they become the selection.
        /// </summary>
        internal void Paste()
        {
            object copied = application.Clipboard;
            if (copied is Slide)
            {
                Presentation.Slides.Paste(Slide == null ? 1 : Slide.SlideIndex + 1)[1].Select();
                return;
            }
            if (Slide == null || copied == null)
            {
                throw new InvalidOperationException(Slide == null ? "There is no slide to paste on." : "Nothing has been copied.");
            }
            var pasted = new List<Shape>();
            var text = copied as string;
            if (text != null)
            {
                pasted.Add(Slide.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, 100, 100, 400, 100));
                pasted[0].TextFrame.TextRange.Text = text;
            }
            else
            {
                foreach (Shape shape in (List<Shape>)copied)
                {
                    pasted.Add(Slide.Shapes.Insert(shape.Clone()));
                }
            }
            selection.Select(PpSelectionType.ppSelectionShapes, pasted);
        }
    }

    public sealed class View
    {
        private readonly DocumentWindow window;

        internal View(DocumentWindow window)
        {
            this.window = window;
        }

        /// <summary>The slide shown; null when the presentation has none.</summary>
        public Slide Slide
        {
            get { return window.Slide; }
        }

        /// <summary>Shows the slide at a position counted from 1; nothing stays selected.</summary>
        public void GotoSlide(int Index)
        {
            window.Slide = window.Presentation.Slides[Index];
            window.Selection.Unselect();
        }
    }

    /// <summary>What is selected in the window: nothing, slides, shapes of the slide shown, or the text of one shape.</summary>
    public sealed class Selection
    {
        private readonly DocumentWindow window;
        private List<Shape> shapes = new List<Shape>();
        private List<Slide> slides = new List<Slide>();

        internal Selection(DocumentWindow window)
        {
            this.window = window;
        }

        public PpSelectionType Type { get; private set; }

        /// <summary>The selected shapes, or the shape whose text is selected; throws when there are none.</summary>
        public ShapeRange ShapeRange
        {
            get
            {
                if (Type != PpSelectionType.ppSelectionShapes && Type != PpSelectionType.ppSelectionText)
                {
                    throw new InvalidOperationException("Nothing appropriate is currently selected.");
                }
                return new ShapeRange(shapes);
            }
        }

        /// <summary>The selected slides; callers read it when slides are selected.</summary>
        public SlideRange SlideRange
        {
            get { return new SlideRange(slides); }
        }

        /// <summary>The selected text: the whole text of the shape being edited; callers read it when text is selected.</summary>
        public TextRange TextRange
        {
            get { return shapes[0].TextFrame.TextRange; }
        }

        public void Unselect()
        {
            Select(PpSelectionType.ppSelectionNone, new List<Shape>());
        }

        /// <summary>Selects shapes or their text on the slide shown, or slides (the first is shown).</summary>
        internal void Select(PpSelectionType type, List<Shape> selectedShapes, List<Slide> selectedSlides = null)
        {
            Type = type;
            shapes = selectedShapes;
            slides = selectedSlides ?? new List<Slide>();
            if (slides.Count > 0)
            {
                window.Slide = slides[0];
            }
        }

        /// <summary>Selects a shape of the slide shown, with the shapes already selected or alone.</summary>
        internal void Add(Shape shape, bool replace)
        {
            var selected = replace || Type != PpSelectionType.ppSelectionShapes ? new List<Shape>() : new List<Shape>(shapes);
            if (!selected.Contains(shape))
            {
                selected.Add(shape);
            }
            Select(PpSelectionType.ppSelectionShapes, selected);
        }

        /// <summary>Drops a deleted shape from the selection.</summary>
        internal void Remove(Shape shape)
        {
            if (shapes.Remove(shape) && shapes.Count == 0)
            {
                Unselect();
            }
        }
    }

    /// <summary>Some shapes of one slide, counted from 1.</summary>
    public sealed class ShapeRange : IEnumerable
    {
        private readonly List<Shape> shapes;

        internal ShapeRange(List<Shape> shapes)
        {
            this.shapes = new List<Shape>(shapes);
        }

        public int Count
        {
            get { return shapes.Count; }
        }

        public Shape this[object Index]
        {
            get { return shapes[Slides.Position(Index, shapes.Count, "shape") - 1]; }
        }

        /// <summary>Makes the shapes one group shape, named "Group" and a number, on top of their slide.</summary>
        public Shape Group()
        {
            if (shapes.Count < 2 || shapes.Exists(shape => shape.Owner == null || shape.Owner != shapes[0].Owner))
            {
                throw new InvalidOperationException("Only two or more shapes of one slide can be grouped.");
            }
            Shapes owner = shapes[0].Owner;
            float left = float.MaxValue, top = float.MaxValue, right = float.MinValue, bottom = float.MinValue;
            foreach (Shape shape in shapes)
            {
                owner.Remove(shape);
                left = Math.Min(left, shape.Left);
                top = Math.Min(top, shape.Top);
                right = Math.Max(right, shape.Left + shape.Width);
                bottom = Math.Max(bottom, shape.Top + shape.Height);
            }
            return owner.Insert(new Shape(MsoShapeType.msoGroup, owner.NextName("Group"), left, top, right - left, bottom - top, null, shapes));
        }

        public IEnumerator GetEnumerator()
        {
            return shapes.GetEnumerator();
        }
    }

    /// <summary>Some slides of one presentation, counted from 1.</summary>
    public sealed class SlideRange : IEnumerable
    {
        private readonly List<Slide> slides;

        internal SlideRange(List<Slide> slides)
        {
            this.slides = new List<Slide>(slides);
        }

        public int Count
        {
            get { return slides.Count; }
        }

        public Slide this[object Index]
        {
            get { return slides[Slides.Position(Index, slides.Count, "slide") - 1]; }
        }

        /// <summary>Selects the slides of the presentation shown; the first of them is shown.</summary>
        public void Select()
        {
            slides[0].Presentation.Application.ActiveWindow.Selection.Select(PpSelectionType.ppSelectionSlides, new List<Shape>(), slides);
        }

        public IEnumerator GetEnumerator()
        {
            return slides.GetEnumerator();
        }
    }
}
