// Stand-in for the spreadsheet library, written from the callers: column filters.
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("dorraLix.Tests")]

namespace unvell.ReoGrid
{
    public partial class Worksheet
    {
        internal readonly List<Data.AutoColumnFilter> filters = new List<Data.AutoColumnFilter>();
        internal Data.AutoColumnFilter FilterOf(int col) => filters.LastOrDefault(f => col >= f.ApplyRange.Col && col <= f.ApplyRange.EndCol);
    }

    public partial class ReoGridControl
    {
        // A filtered column shows a drop-down button at the right of its header.
        static Rectangle FilterButton(Rectangle head) => new Rectangle(head.Right - 17, head.Y + (head.Height - 16) / 2, 16, 16);

        void PaintFilterButtons(System.Drawing.Graphics g, Worksheet ws)
        {
            foreach (var f in ws.filters)
                for (int c = f.ApplyRange.Col; c <= f.ApplyRange.EndCol && c < ws.ColumnCount; c++)
                    if (ws.IsColumnVisible(c)) ControlPaint.DrawComboButton(g, FilterButton(ColumnHeaderRect(c)), ButtonState.Flat);
        }

        partial void OnColumnHeaderMouseDown(Worksheet ws, int col, Rectangle headerRect, Point mouse, ref bool handled)
        {
            var f = ws.FilterOf(col);
            if (f == null || !FilterButton(headerRect).Contains(mouse)) return;
            handled = true;
            f.ColumnMenu(col).Show(this, new Point(headerRect.X, headerRect.Bottom));
        }
    }
}

namespace unvell.ReoGrid.Data
{
    // Keeps, per column, the texts the user unticked; rows showing one of them are hidden.
    public class AutoColumnFilter
    {
        internal readonly Dictionary<int, HashSet<string>> excluded = new Dictionary<int, HashSet<string>>();
        internal Worksheet Worksheet { get; }
        public RangePosition ApplyRange { get; set; }
        internal AutoColumnFilter(Worksheet ws, RangePosition range) { Worksheet = ws; ApplyRange = range; ws.filters.Add(this); ws.Invalidate(); }

        public void Apply()
        {
            var r = Worksheet.FixRange(ApplyRange);
            for (int i = r.Row; i <= r.EndRow; i++)
                Worksheet.RowHeaders[i].hidden = excluded.Any(x => r.Contains(i, x.Key) && x.Value.Contains(Worksheet.GetCellText(i, x.Key)));
            Worksheet.OnRowsHeightChanged(r.Row, r.Rows);
        }

        public void Detach()
        {
            var r = Worksheet.FixRange(ApplyRange);
            Worksheet.filters.Remove(this);
            Worksheet.ShowRows(r.Row, r.Rows);
        }

        // The drop-down of a column's values; ticks change the conditions, closing it applies them.
        internal ContextMenuStrip ColumnMenu(int col)
        {
            // ReoGrid's filter drop-down also has a select-all entry and OK and Cancel buttons,
            // and applies only on OK. This menu lists one tick per distinct cell text and applies
            // the ticks whenever it closes, whatever closed it.
            var r = Worksheet.FixRange(ApplyRange);
            if (!excluded.TryGetValue(col, out var ex)) excluded[col] = ex = new HashSet<string>();
            var menu = new ContextMenuStrip();
            foreach (var t in Enumerable.Range(r.Row, r.Rows).Select(i => Worksheet.GetCellText(i, col)).Distinct().OrderBy(t => t))
            {
                var item = new ToolStripMenuItem(t == "" ? "(Blanks)" : t) { Tag = t, CheckOnClick = true, Checked = !ex.Contains(t) };
                item.CheckedChanged += (s, e) => { if (item.Checked) ex.Remove(t); else ex.Add(t); };
                menu.Items.Add(item);
            }
            menu.Closing += (s, e) => e.Cancel = e.CloseReason == ToolStripDropDownCloseReason.ItemClicked;
            menu.Closed += (s, e) => Apply();
            return menu;
        }
    }
}

namespace unvell.ReoGrid.Actions
{
    public class CreateAutoFilterAction : WorksheetAction
    {
        readonly RangePosition range;
        public Data.AutoColumnFilter AutoColumnFilter { get; private set; }
        public CreateAutoFilterAction(RangePosition range) { this.range = range; }
        public override void Do() => AutoColumnFilter = new Data.AutoColumnFilter(Worksheet, range);
    }
}
