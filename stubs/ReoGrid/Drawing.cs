// Stand-in for the spreadsheet library, written from the callers: floating objects and rich text.
using System.Collections.Generic;

namespace unvell.ReoGrid
{
    public partial class Worksheet
    {
        public List<Drawing.DrawingObject> FloatingObjects { get; } = new List<Drawing.DrawingObject>();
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
    }

    public class ImageObject : DrawingObject
    {
        public System.Drawing.Image Image { get; set; }
        public ImageObject(System.Drawing.Image image) { Image = image; if (image != null) { Width = image.Width; Height = image.Height; } }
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
