// Stand-in for the spreadsheet library, written from the callers: cell bodies.
using System;
using System.Drawing;
using System.Windows.Forms;
using unvell.ReoGrid.Events;

namespace unvell.ReoGrid.CellTypes
{
    public class CellBody
    {
        public Cell Cell { get; internal set; }
        internal virtual void OnPaint(System.Drawing.Graphics g, Rectangle bounds) { }
        internal virtual bool OnMouseDown(CellMouseEventArgs e) => false;
        internal virtual bool OnMouseUp(CellMouseEventArgs e) => false;
        internal void Invalidate() => Cell?.Worksheet?.Invalidate();
        internal static void DrawImage(System.Drawing.Graphics g, Image img, Rectangle b, bool zoom, bool clip)
        {
            if (img == null || b.Width <= 0 || b.Height <= 0) return;
            if (clip) { var s = g.Save(); g.SetClip(b); g.DrawImage(img, b.X + (b.Width - img.Width) / 2, b.Y + (b.Height - img.Height) / 2, img.Width, img.Height); g.Restore(s); return; }
            if (zoom)
            {
                float f = Math.Min((float)b.Width / img.Width, (float)b.Height / img.Height);
                int w = (int)(img.Width * f), h = (int)(img.Height * f);
                b = new Rectangle(b.X + (b.Width - w) / 2, b.Y + (b.Height - h) / 2, w, h);
            }
            g.DrawImage(img, b);
        }
    }

    public class CheckBoxCell : CellBody
    {
        bool isChecked;
        public bool IsChecked
        {
            get => isChecked;
            // In ReoGrid a check box cell's state is its cell's data, so toggling it writes true
            // or false there. This stub keeps the state only in the body and leaves the cell's
            // Data untouched.
            set { if (isChecked == value) return; isChecked = value; Invalidate(); CheckChanged?.Invoke(this, EventArgs.Empty); }
        }
        public event EventHandler CheckChanged;
        internal override void OnPaint(System.Drawing.Graphics g, Rectangle b) =>
            ControlPaint.DrawCheckBox(g, b.X + (b.Width - 13) / 2, b.Y + (b.Height - 13) / 2, 13, 13, ButtonState.Flat | (isChecked ? ButtonState.Checked : 0));
        internal override bool OnMouseDown(CellMouseEventArgs e) => true;
        internal override bool OnMouseUp(CellMouseEventArgs e) { if (e.Buttons == MouseButtons.Left) IsChecked = !isChecked; return true; }
    }

    public class ImageButtonCell : CellBody
    {
        Image image; bool pressed;
        public Image Image { get => image; set { image = value; Invalidate(); } }
        public event EventHandler<CellMouseEventArgs> Click;
        internal override void OnPaint(System.Drawing.Graphics g, Rectangle b)
        {
            b.Inflate(-1, -1);
            ControlPaint.DrawButton(g, b, pressed ? ButtonState.Pushed : ButtonState.Normal);
            b.Inflate(-3, -3);
            DrawImage(g, image, b, true, false);
        }
        internal override bool OnMouseDown(CellMouseEventArgs e) { pressed = true; Invalidate(); return true; }
        internal override bool OnMouseUp(CellMouseEventArgs e)
        {
            if (!pressed) return true;
            pressed = false; Invalidate();
            Click?.Invoke(this, e);
            return true;
        }
    }

    public enum ImageCellViewMode { Stretch, Zoom, Clip }

    public class ImageCell : CellBody
    {
        Image image;
        public Image Image { get => image; set { image = value; Invalidate(); } }
        public ImageCellViewMode ViewMode { get; set; }
        internal override void OnPaint(System.Drawing.Graphics g, Rectangle b) => DrawImage(g, image, b, ViewMode == ImageCellViewMode.Zoom, ViewMode == ImageCellViewMode.Clip);
    }
}
