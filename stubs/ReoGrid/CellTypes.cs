// Stand-in for the spreadsheet library, written from the callers: cell bodies.
using System;
using System.Drawing;
using unvell.ReoGrid.Events;

namespace unvell.ReoGrid.CellTypes
{
    public class CellBody
    {
        public Cell Cell { get; internal set; }
        public virtual void OnPaint(System.Drawing.Graphics g, Rectangle bounds) { }
        public virtual bool OnMouseDown(CellMouseEventArgs e) => false;
        public virtual bool OnMouseUp(CellMouseEventArgs e) => false;
    }

    public class CheckBoxCell : CellBody
    {
        public bool IsChecked { get; set; }
        public event EventHandler CheckChanged;
        protected void RaiseCheckChanged() => CheckChanged?.Invoke(this, EventArgs.Empty);
    }

    public class ImageButtonCell : CellBody
    {
        public Image Image { get; set; }
        public event EventHandler<CellMouseEventArgs> Click;
        protected void RaiseClick(CellMouseEventArgs e) => Click?.Invoke(this, e);
    }

    public enum ImageCellViewMode { Stretch, Zoom, Clip }

    public class ImageCell : CellBody
    {
        public Image Image { get; set; }
        public ImageCellViewMode ViewMode { get; set; }
    }
}
