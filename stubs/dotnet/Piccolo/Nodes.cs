// Stand-in for Piccolo.NET's PPath, PText and PImage (UMD.HCIL.Piccolo.Nodes), written from the
// editor's calls, not from Piccolo's source: a GDI+ path filled with the brush and stroked with
// the pen, a line of text sized to its font, and a bitmap stretched over the node's bounds.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using UMD.HCIL.Piccolo.Util;

namespace UMD.HCIL.Piccolo.Nodes
{
    /// <summary>
    /// A shape made of lines, rectangles, ellipses, polygons, arcs and curves. Each Add starts a
    /// figure of its own; the bounds follow the geometry, the pen's width left out.
    /// </summary>
    public class PPath : PNode
    {
        private readonly GraphicsPath path = new GraphicsPath();
        private Pen pen = new Pen(Color.Black, 1);

        public PPath()
        {
            Brush = Brushes.White;
        }

        public Pen Pen
        {
            get => pen;
            set { pen = value; InvalidatePaint(); }
        }

        // The members below are the editor's, not Piccolo's: its shapes set colours by value and
        // darken them at night (SetBrush with the night flag and ControlPaint's darkening factor).
        public bool DimColorsAtNight { get; set; } = true;

        public Color BrushColor
        {
            get => (Brush as SolidBrush)?.Color ?? Color.Empty;
            set => Brush = new SolidBrush(value);
        }

        public Color PenColor
        {
            get => pen?.Color ?? Color.Empty;
            set => Pen = new Pen(value, pen?.Width ?? 1);
        }

        public float PenWidth
        {
            get => pen?.Width ?? 0;
            set => Pen = new Pen(pen?.Color ?? Color.Black, value);
        }

        public void SetBrush(Color color, bool night, float factor)
        {
            BrushColor = night && DimColorsAtNight ? System.Windows.Forms.ControlPaint.Dark(color, factor) : color;
        }

        public static PPath CreateLine(float x1, float y1, float x2, float y2)
        {
            var p = new PPath();
            p.AddLine(x1, y1, x2, y2);
            return p;
        }

        public static PPath CreateRectangle(float x, float y, float width, float height)
        {
            var p = new PPath();
            p.AddRectangle(x, y, width, height);
            return p;
        }

        public static PPath CreateEllipse(float x, float y, float width, float height)
        {
            var p = new PPath();
            p.AddEllipse(x, y, width, height);
            return p;
        }

        public static PPath CreatePolygon(PointF[] points)
        {
            var p = new PPath();
            p.AddPolygon(points);
            return p;
        }

        public void AddLine(float x1, float y1, float x2, float y2)
        {
            path.StartFigure();
            path.AddLine(x1, y1, x2, y2);
            changed();
        }

        /// <summary>A rectangle from a corner and a size; a negative size reaches left or up.</summary>
        public void AddRectangle(float x, float y, float width, float height)
        {
            path.AddRectangle(normal(x, y, width, height));
            changed();
        }

        public void AddEllipse(float x, float y, float width, float height)
        {
            path.AddEllipse(normal(x, y, width, height));
            changed();
        }

        /// <summary>A closed figure through the points; two points give a line.</summary>
        public void AddPolygon(PointF[] points)
        {
            if (points.Length < 2) return;
            path.StartFigure();
            path.AddLines(points);
            path.CloseFigure();
            changed();
        }

        /// <summary>Part of the ellipse in the rectangle, from startAngle through sweepAngle degrees.</summary>
        public void AddArc(float x, float y, float width, float height, float startAngle, float sweepAngle)
        {
            var r = normal(x, y, width, height);
            if (r.Width <= 0 || r.Height <= 0) return;
            path.StartFigure();
            path.AddArc(r, startAngle, sweepAngle);
            changed();
        }

        public void AddBezier(float x1, float y1, float x2, float y2, float x3, float y3, float x4, float y4)
        {
            path.StartFigure();
            path.AddBezier(x1, y1, x2, y2, x3, y3, x4, y4);
            changed();
        }

        /// <summary>Removes all the figures.</summary>
        public void Reset()
        {
            path.Reset();
            changed();
        }

        private static RectangleF normal(float x, float y, float width, float height)
        {
            if (width < 0) { x += width; width = -width; }
            if (height < 0) { y += height; height = -height; }
            return new RectangleF(x, y, width, height);
        }

        private void changed()
        {
            var b = path.PointCount == 0 ? RectangleF.Empty : path.GetBounds();
            base.SetBounds(b.X, b.Y, b.Width, b.Height);
        }

        /// <summary>Stretches the figures from the old bounds onto the new ones.</summary>
        public override bool SetBounds(float x, float y, float width, float height)
        {
            var old = Bounds;
            if (path.PointCount > 0 && old.Width > 0 && old.Height > 0)
            {
                using (var m = new Matrix())
                {
                    m.Translate(x, y);
                    m.Scale(width / old.Width, height / old.Height);
                    m.Translate(-old.X, -old.Y);
                    path.Transform(m);
                }
            }
            return base.SetBounds(x, y, width, height);
        }

        protected override void Paint(PPaintContext paintContext)
        {
            if (path.PointCount == 0) return;
            if (Brush != null) paintContext.Graphics.FillPath(Brush, path);
            if (pen != null) paintContext.Graphics.DrawPath(pen, path);
        }

        /// <summary>Inside the fill when there is a brush, or on the stroke within two pixels.</summary>
        internal override bool HitTest(PointF point, float pixel)
        {
            if (path.PointCount == 0) return false;
            float reach = (pen?.Width ?? 0) / 2 + 2 * pixel;
            var r = Bounds;
            r.Inflate(reach, reach);
            if (!r.Contains(point)) return false;
            // libgdiplus flattens curves coarsely in the path's own units, missing the inside of a
            // small ellipse, so the fill is tested at the screen's scale.
            if (Brush != null)
                using (var screen = (GraphicsPath)path.Clone())
                using (var m = new Matrix(1 / pixel, 0, 0, 1 / pixel, 0, 0))
                {
                    screen.Transform(m);
                    if (screen.IsVisible(point.X / pixel, point.Y / pixel)) return true;
                }
            if (pen == null) return false;
            using (var wide = new Pen(Color.Black, reach * 2)) return path.IsOutlineVisible(point, wide);
        }
    }

    /// <summary>A line of text whose bounds take the text's measured size.</summary>
    public class PText : PNode
    {
        private static readonly Graphics measurer = Graphics.FromImage(new Bitmap(1, 1));
        private static readonly Font defaultFont = new Font("Arial", 12f);
        private string text = "";
        private Font font = defaultFont;
        private Brush textBrush = Brushes.Black;
        private StringAlignment alignment = StringAlignment.Near;

        public PText() { }

        public PText(string text)
        {
            Text = text;
        }

        public string Text
        {
            get => text;
            set { text = value ?? ""; resize(); }
        }

        public Font Font
        {
            get => font;
            set { font = value; resize(); }
        }

        public Brush TextBrush
        {
            get => textBrush;
            set { textBrush = value; InvalidatePaint(); }
        }

        /// <summary>How the lines of the text line up inside the bounds.</summary>
        public StringAlignment TextAlignment
        {
            get => alignment;
            set { alignment = value; InvalidatePaint(); }
        }

        private void resize()
        {
            var size = text.Length == 0 ? SizeF.Empty : measurer.MeasureString(text, font);
            SetBounds(X, Y, size.Width, size.Height);
        }

        protected override void Paint(PPaintContext paintContext)
        {
            base.Paint(paintContext);
            if (text.Length == 0 || textBrush == null) return;
            // Neither wrapped nor clipped: at other scales the text measures a little wider.
            using (var format = new StringFormat(StringFormatFlags.NoWrap | StringFormatFlags.NoClip) { Alignment = alignment })
                paintContext.Graphics.DrawString(text, font, textBrush, Bounds, format);
        }
    }

    /// <summary>A bitmap drawn over the node's bounds, which start at the image's size.</summary>
    public class PImage : PNode
    {
        private Image image;

        public PImage() { }

        /// <summary>
        /// Loads the image file; a missing or unreadable file throws as Image.FromFile does. It is
        /// read through a stream, so that the editor's backslash paths are mapped as other files are.
        /// </summary>
        public PImage(string fileName) : this(Image.FromStream(new System.IO.MemoryStream(System.IO.File.ReadAllBytes(fileName)))) { }

        public PImage(Image image)
        {
            Image = image;
        }

        public Image Image
        {
            get => image;
            set
            {
                image = value;
                if (image != null) SetBounds(X, Y, image.Width, image.Height);
                else InvalidatePaint();
            }
        }

        protected override void Paint(PPaintContext paintContext)
        {
            base.Paint(paintContext);
            if (image != null && !Bounds.IsEmpty) paintContext.Graphics.DrawImage(image, Bounds);
        }
    }
}
