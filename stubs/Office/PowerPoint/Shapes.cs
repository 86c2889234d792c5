// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// The shapes on a slide: pictures, text boxes, rectangles and groups, how they are drawn and stored.

using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Microsoft.Office.Core;

namespace Microsoft.Office.Interop.PowerPoint
{
    /// <summary>
    /// The shapes on a slide in drawing order. A new shape is named after its kind
    /// and a number counted on the slide ("Picture 3"); copies keep their names.
    /// </summary>
    public sealed class Shapes : IEnumerable
    {
        private readonly Slide slide;
        private readonly List<Shape> shapes = new List<Shape>();

        internal Shapes(Slide slide)
        {
            this.slide = slide;
        }

        internal Slide Slide
        {
            get { return slide; }
        }

        public int Count
        {
            get { return shapes.Count; }
        }

        /// <summary>The shape with a name, the shapes inside groups included: callers name the shape.</summary>
        public Shape this[object Index]
        {
            get
            {
                var name = (string)Index;
                return shapes.SelectMany(shape => shape.Type == MsoShapeType.msoGroup ? shape.Items.Prepend(shape) : new[] { shape }).First(shape => shape.Name == name);
            }
        }

        /// <summary>Adds a picture from a file; a negative width or height takes the picture's own size.</summary>
        /// <param name="LinkToFile">Accepted and ignored: the picture is always kept in the presentation.</param>
        /// <param name="SaveWithDocument">Accepted and ignored.</param>
        public Shape AddPicture(string FileName, MsoTriState LinkToFile, MsoTriState SaveWithDocument, float Left, float Top,
            float Width = -1, float Height = -1)
        {
            byte[] picture = File.ReadAllBytes(FileName);
            using (Image image = Pictures.Load(picture))
            {
                Width = Width < 0 ? image.Width * 72f / image.HorizontalResolution : Width;
                Height = Height < 0 ? image.Height * 72f / image.VerticalResolution : Height;
            }
            return Insert(new Shape(MsoShapeType.msoPicture, NextName("Picture"), Left, Top, Width, Height, picture));
        }

        /// <summary>Adds a video or sound: the stand-in plays no media, so this always throws.</summary>
        public Shape AddMediaObject2(string FileName, MsoTriState LinkToFile, MsoTriState SaveWithDocument, float Left, float Top,
            float Width, float Height)
        {
            throw new NotSupportedException("The stand-in holds no media: " + FileName);
        }

        /// <summary>Adds an empty text box without fill or outline.</summary>
        public Shape AddTextbox(MsoTextOrientation Orientation, float Left, float Top, float Width, float Height)
        {
            return Insert(new Shape(MsoShapeType.msoTextBox, NextName("TextBox"), Left, Top, Width, Height));
        }

        /// <summary>Adds a rectangle with a blue fill and a dark blue outline.</summary>
        public Shape AddShape(MsoAutoShapeType Type, float Left, float Top, float Width, float Height)
        {
            Shape shape = Insert(new Shape(MsoShapeType.msoAutoShape, NextName("Rectangle"), Left, Top, Width, Height));
            shape.Fill.ForeColor.RGB = 0xC47244;
            shape.Line.Visible = MsoTriState.msoTrue;
            return shape;
        }

        /// <summary>The shapes with the names or at the positions in an array.</summary>
        public ShapeRange Range(object Index)
        {
            return new ShapeRange(((Array)Index).Cast<object>().Select(item => this[item]).ToList());
        }

        public IEnumerator GetEnumerator()
        {
            return shapes.ToArray().GetEnumerator();
        }

        internal Shape Insert(Shape shape)
        {
            shape.Owner = this;
            shapes.Add(shape);
            return shape;
        }

        internal void Remove(Shape shape)
        {
            shapes.Remove(shape);
            slide.Presentation.Application.ActiveWindow.Selection.Remove(shape);
        }

        internal string NextName(string kind)
        {
            return kind + " " + ++slide.LastShapeId;
        }
    }

    /// <summary>The shapes of a group.</summary>
    public sealed class GroupShapes : IEnumerable
    {
        private readonly List<Shape> items;

        internal GroupShapes(List<Shape> items)
        {
            this.items = items;
        }

        public IEnumerator GetEnumerator()
        {
            return items.ToArray().GetEnumerator();
        }
    }

    /// <summary>
    /// A shape on a slide, placed in points from the slide's top-left corner. A picture keeps its
    /// proportions when its width or height is set. A group's shapes keep their own places on the
    /// slide: moving a group does not move them.
    /// </summary>
    public sealed class Shape
    {
        private readonly byte[] picture;
        private readonly List<Shape> items;
        private readonly TextFrame textFrame;
        private readonly FillFormat fill = new FillFormat();
        private readonly LineFormat line = new LineFormat();
        private float width;
        private float height;

        internal Shape(MsoShapeType type, string name, float left, float top, float width, float height, byte[] picture = null, List<Shape> items = null)
        {
            Type = type;
            Name = name;
            Left = left;
            Top = top;
            this.width = width;
            this.height = height;
            this.picture = picture;
            this.items = items;
            if (type == MsoShapeType.msoTextBox || type == MsoShapeType.msoAutoShape)
            {
                textFrame = new TextFrame(this);
            }
        }

        /// <summary>The shapes of the slide the shape is on; null for a copy on the clipboard.</summary>
        internal Shapes Owner { get; set; }

        internal List<Shape> Items
        {
            get { return items; }
        }

        public MsoShapeType Type { get; private set; }

        public string Name { get; set; }

        public float Left { get; set; }

        public float Top { get; set; }

        public float Width
        {
            get { return width; }
            set
            {
                height = picture != null && width > 0 ? height * value / width : height;
                width = value;
            }
        }

        public float Height
        {
            get { return height; }
            set
            {
                width = picture != null && height > 0 ? width * value / height : width;
                height = value;
            }
        }

        /// <summary>True for text boxes and rectangles.</summary>
        public bool HasTextFrame
        {
            get { return textFrame != null; }
        }

        /// <summary>The text of a text box or rectangle; callers ask it of those only.</summary>
        public TextFrame TextFrame
        {
            get { return textFrame; }
        }

        /// <summary>The shapes of a group; callers ask it of groups only.</summary>
        public GroupShapes GroupItems
        {
            get { return new GroupShapes(items); }
        }

        public FillFormat Fill
        {
            get { return fill; }
        }

        public LineFormat Line
        {
            get { return line; }
        }

        /// <summary>Writes a picture's own bitmap as a PNG file; callers export pictures only.</summary>
        /// <param name="ScaleWidth">Accepted and ignored.</param>
        /// <param name="ScaleHeight">Accepted and ignored.</param>
        public void Export(string PathName, PpShapeFormat Filter, int ScaleWidth, int ScaleHeight, PpExportMode ExportMode)
        {
            using (Image image = Pictures.Load(picture))
            {
                Pictures.Save(image, PathName);
            }
        }

        /// <summary>Copies the shape to the program's clipboard.</summary>
        public void Copy()
        {
            Owner.Slide.Presentation.Application.Clipboard = new List<Shape> { Clone() };
        }

        public void Delete()
        {
            Owner.Remove(this);
        }

        /// <summary>Selects the shape, alone or (Replace msoFalse) with those selected; it must be on the slide shown.</summary>
        public void Select(MsoTriState Replace = MsoTriState.msoTrue)
        {
            Owner.Slide.Presentation.Application.ActiveWindow.Selection.Add(this, Replace != MsoTriState.msoFalse);
        }

        internal Shape Clone()
        {
            return FromXml(ToXml());
        }

        /// <summary>Draws the shape in slide points: fill, picture, outline, then text.</summary>
        internal void Draw(Graphics g)
        {
            if (items != null)
            {
                items.ForEach(item => item.Draw(g));
                return;
            }
            var bounds = new RectangleF(Left, Top, width, height);
            fill.Draw(g, bounds);
            if (picture != null)
            {
                using (Image image = Pictures.Load(picture))
                {
                    g.DrawImage(image, bounds);
                }
            }
            if (line.Visible != MsoTriState.msoFalse)
            {
                using (var pen = new Pen(Color.FromArgb(47, 82, 143)))
                {
                    g.DrawRectangle(pen, Left, Top, width, height);
                }
            }
            if (textFrame != null && textFrame.TextRange.Text.Length > 0)
            {
                using (var font = new System.Drawing.Font(FontFamily.GenericSansSerif, textFrame.TextRange.Font.Size, GraphicsUnit.Pixel))
                using (var brush = new SolidBrush(Type == MsoShapeType.msoAutoShape ? Color.White : Color.Black))
                {
                    g.DrawString(textFrame.TextRange.Text.Replace('\r', '\n'), font, brush, bounds);
                }
            }
        }

        internal XElement ToXml()
        {
            return new XElement("shape", new XAttribute("type", Type), new XAttribute("name", Name),
                new XAttribute("left", Left), new XAttribute("top", Top), new XAttribute("width", width), new XAttribute("height", height),
                new XAttribute("line", line.Visible), fill.ToXml(),
                picture == null ? null : new XAttribute("picture", Convert.ToBase64String(picture)),
                textFrame == null ? null : new[] { new XAttribute("text", textFrame.TextRange.Text), new XAttribute("size", textFrame.TextRange.Font.Size) },
                items == null ? null : items.Select(item => item.ToXml()));
        }

        internal static Shape FromXml(XElement element)
        {
            var picture = (string)element.Attribute("picture");
            var shape = new Shape((MsoShapeType)Enum.Parse(typeof(MsoShapeType), (string)element.Attribute("type")), (string)element.Attribute("name"),
                (float)element.Attribute("left"), (float)element.Attribute("top"), (float)element.Attribute("width"), (float)element.Attribute("height"),
                picture == null ? null : Convert.FromBase64String(picture),
                element.Attribute("type").Value == "msoGroup" ? element.Elements("shape").Select(FromXml).ToList() : null);
            shape.line.Visible = (MsoTriState)Enum.Parse(typeof(MsoTriState), (string)element.Attribute("line"));
            shape.fill.FromXml(element);
            if (shape.textFrame != null)
            {
                shape.textFrame.TextRange.Text = (string)element.Attribute("text");
                shape.textFrame.TextRange.Font.Size = (float)element.Attribute("size");
            }
            return shape;
        }
    }

    /// <summary>The text of a text box or rectangle, drawn from its top-left corner.</summary>
    public sealed class TextFrame
    {
        private readonly TextRange textRange;

        internal TextFrame(Shape shape)
        {
            textRange = new TextRange(shape);
        }

        public TextRange TextRange
        {
            get { return textRange; }
        }

        /// <summary>Stored only: the shape keeps its size.</summary>
        public bool AutoSize { get; set; }

        /// <summary>Stored only.</summary>
        public MsoVerticalAnchor VerticalAnchor { get; set; }

        /// <summary>Stored only.</summary>
        public MsoHorizontalAnchor HorizontalAnchor { get; set; }
    }

    /// <summary>The whole text of a shape; paragraphs are separated by CR.</summary>
    public sealed class TextRange
    {
        private readonly Shape shape;
        private readonly Font font = new Font();

        internal TextRange(Shape shape)
        {
            this.shape = shape;
            Text = string.Empty;
        }

        public string Text { get; set; }

        public Font Font
        {
            get { return font; }
        }

        /// <summary>Copies the text to the program's clipboard.</summary>
        public void Copy()
        {
            shape.Owner.Slide.Presentation.Application.Clipboard = Text;
        }

        /// <summary>Selects the text, as the user does who edits it; the shape must be on the slide shown.</summary>
        public void Select()
        {
            shape.Select();
            shape.Owner.Slide.Presentation.Application.ActiveWindow.Selection.Select(PpSelectionType.ppSelectionText, new List<Shape> { shape });
        }
    }

    public sealed class Font
    {
        internal Font()
        {
            Size = 18;
        }

        /// <summary>The size in points; 18 unless set.</summary>
        public float Size { get; set; }
    }

    /// <summary>The inside of a shape: none, a colour, or a picture stretched over the shape.</summary>
    public sealed class FillFormat
    {
        private readonly ColorFormat foreColor = new ColorFormat();
        private byte[] picture;

        internal FillFormat()
        {
        }

        /// <summary>The fill colour; setting it fills the shape with it.</summary>
        public ColorFormat ForeColor
        {
            get { return foreColor; }
        }

        /// <summary>Fills the shape with a picture from a file.</summary>
        public void UserPicture(string PictureFile)
        {
            picture = File.ReadAllBytes(PictureFile);
        }

        internal void Draw(Graphics g, RectangleF bounds)
        {
            if (picture != null)
            {
                using (Image image = Pictures.Load(picture))
                {
                    g.DrawImage(image, bounds);
                }
            }
            else if (foreColor.IsSet)
            {
                using (var brush = new SolidBrush(ColorTranslator.FromOle(foreColor.RGB)))
                {
                    g.FillRectangle(brush, bounds);
                }
            }
        }

        internal XAttribute[] ToXml()
        {
            return new[] { foreColor.IsSet ? new XAttribute("fill", foreColor.RGB) : null, picture == null ? null : new XAttribute("fillPicture", Convert.ToBase64String(picture)) };
        }

        internal void FromXml(XElement element)
        {
            if (element.Attribute("fill") != null)
            {
                foreColor.RGB = (int)element.Attribute("fill");
            }
            var fillPicture = (string)element.Attribute("fillPicture");
            picture = fillPicture == null ? null : Convert.FromBase64String(fillPicture);
        }
    }

    public sealed class ColorFormat
    {
        private int rgb;

        internal ColorFormat()
        {
        }

        /// <summary>The colour as an RGB number (red in the low byte).</summary>
        public int RGB
        {
            get { return rgb; }
            set
            {
                rgb = value;
                IsSet = true;
            }
        }

        internal bool IsSet { get; private set; }
    }

    /// <summary>The outline of a shape, drawn when visible.</summary>
    public sealed class LineFormat
    {
        internal LineFormat()
        {
            Visible = MsoTriState.msoFalse;
        }

        public MsoTriState Visible { get; set; }
    }

    /// <summary>Reading and writing the pictures that shapes hold.</summary>
    internal static class Pictures
    {
        /// <summary>96 pixels to the inch, 72 points to the inch.</summary>
        public const float PixelsPerPoint = 96f / 72f;

        /// <summary>A picture from the bytes of its file; throws when they are not a picture.</summary>
        public static Image Load(byte[] bytes)
        {
            return Image.FromStream(new MemoryStream(bytes));
        }

        /// <summary>Writes a picture to a file as PNG.</summary>
        public static void Save(Image image, string file)
        {
            using (var stream = File.Create(file))
            {
                image.Save(stream, ImageFormat.Png);
            }
        }
    }
}
