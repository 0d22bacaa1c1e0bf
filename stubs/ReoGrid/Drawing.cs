// Stand-in for the spreadsheet library, written from the callers: floating objects and rich text.
using System.Collections.Generic;

namespace unvell.ReoGrid
{
    public partial class Worksheet
    {
        public List<Drawing.DrawingObject> FloatingObjects { get; } = new List<Drawing.DrawingObject>();

    }

    public partial class ReoGridControl
    {
        /// <summary>
        /// Floating objects are only painted here, offset by the sheet origin. ReoGrid also lets
        /// the user select, move and resize them with the mouse.
        /// </summary>
        partial void PaintOverlays(System.Drawing.Graphics g, Worksheet ws, System.Drawing.Point origin)
        {
            foreach (var o in ws.FloatingObjects) o.Draw(g, new System.Drawing.RectangleF(origin.X + o.Location.X, origin.Y + o.Location.Y, o.Width, o.Height));
            PaintFilterButtons(g, ws);
        }
    }
}

namespace unvell.ReoGrid.Graphics
{
    public struct Point
    {
        public float X { get; set; }
        public float Y { get; set; }
        public Point(float x, float y) { X = x; Y = y; }
    }
}

namespace unvell.ReoGrid.Drawing
{
    public class DrawingObject
    {
        public Graphics.Point Location { get; set; }
        public float Width { get; set; }
        public float Height { get; set; }
        internal virtual void Draw(System.Drawing.Graphics g, System.Drawing.RectangleF r) { }
    }

    public class ImageObject : DrawingObject
    {
        internal System.Drawing.Image Image { get; }
        public ImageObject(System.Drawing.Image image) { Image = image; if (image != null) { Width = image.Width; Height = image.Height; } }
        internal override void Draw(System.Drawing.Graphics g, System.Drawing.RectangleF r) { if (Image != null) g.DrawImage(Image, r); }
    }
    public class RichText
    {
        public List<(string Text, string FontName, float FontSize, System.Drawing.FontStyle Style)> Runs { get; } = new List<(string, string, float, System.Drawing.FontStyle)>();
        public RichText Regular(string text, string fontName = null, float fontSize = 0) { Runs.Add((text, fontName, fontSize, System.Drawing.FontStyle.Regular)); return this; }
        public RichText Bold(string text, string fontName = null, float fontSize = 0) { Runs.Add((text, fontName, fontSize, System.Drawing.FontStyle.Bold)); return this; }
        public RichText Italic(string text, string fontName = null, float fontSize = 0) { Runs.Add((text, fontName, fontSize, System.Drawing.FontStyle.Italic)); return this; }
        public override string ToString() => string.Concat(Runs.ConvertAll(r => r.Text));
    }
}
