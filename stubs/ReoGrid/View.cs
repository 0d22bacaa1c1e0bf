// Stand-in for the spreadsheet library, written from the callers: painting and user input of the grid control.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace unvell.ReoGrid
{
    public partial class ReoGridControl
    {
        internal void EndEdit(bool apply) { }
        internal RangePosition VisibleRange(Worksheet ws) => new RangePosition(0, 0, 1, 1);
        internal void ScrollToCell(Worksheet ws, int row, int col) { }
        public void ScrollCurrentWorksheet(float x, float y) => RaiseScrolled(x, y);
    }
}
