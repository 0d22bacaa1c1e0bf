// Stand-in for the spreadsheet library, written from the callers: painting and user input of the grid control.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using unvell.ReoGrid.Actions;
using unvell.ReoGrid.Events;
using unvell.ReoGrid.Interaction;

namespace unvell.ReoGrid
{
    public partial class Worksheet
    {
        internal int ScrollX, ScrollY;
    }

    // Pixel geometry of a sheet as shown: header sizes, freeze, scroll, cumulative row tops and column lefts.
    internal class SheetLayout
    {
        public int[] RowTop, ColLeft;
        public int HX, HY, FR, FC, SX, SY;
        /// <summary>
        /// Row heights and column widths are used at their stored pixel sizes with no zoom factor
        /// applied, so painting and hit testing here ignore the worksheet's zoom, unlike ReoGrid,
        /// which scales the grid by the sheet's scale factor.
        /// </summary>
        public SheetLayout(Worksheet ws, bool headers = true)
        {
            RowTop = Sums(ws.RowHeaders.Select(h => h.hidden ? 0 : (int)h.height));
            ColLeft = Sums(ws.ColumnHeaders.Select(h => h.hidden ? 0 : (int)h.width));
            HX = headers && ws.HasSettings(WorksheetSettings.View_ShowRowHeader) ? ws.RowHeaderWidth : 0;
            HY = headers && ws.HasSettings(WorksheetSettings.View_ShowColumnHeader) ? 20 : 0;
            FR = Math.Min(ws.FreezePos.Row, ws.RowCount); FC = Math.Min(ws.FreezePos.Col, ws.ColumnCount);
            SX = ws.ScrollX; SY = ws.ScrollY;
        }
        static int[] Sums(System.Collections.Generic.IEnumerable<int> v)
        {
            var l = new System.Collections.Generic.List<int> { 0 };
            foreach (var x in v) l.Add(l[l.Count - 1] + x);
            return l.ToArray();
        }
        public int X(int c) => HX + ColLeft[c] - (c < FC ? 0 : SX);
        public int Y(int r) => HY + RowTop[r] - (r < FR ? 0 : SY);
        public int FrozenW => ColLeft[FC];
        public int FrozenH => RowTop[FR];
        public Rectangle Rect(int r, int c, int rows = 1, int cols = 1) => new Rectangle(X(c), Y(r), ColLeft[c + cols] - ColLeft[c], RowTop[r + rows] - RowTop[r]);
        // Index at a content offset (already unscrolled), or -1.
        static int Find(int[] a, int from, int to, int v)
        {
            for (int i = from; i < to; i++) if (v >= a[i] && v < a[i + 1]) return i;
            return -1;
        }
        public int ColAt(int x) { x -= HX; if (x < 0) return -1; return x < FrozenW ? Find(ColLeft, 0, FC, x) : Find(ColLeft, FC, ColLeft.Length - 1, x + SX); }
        public int RowAt(int y) { y -= HY; if (y < 0) return -1; return y < FrozenH ? Find(RowTop, 0, FR, y) : Find(RowTop, FR, RowTop.Length - 1, y + SY); }
        public int FirstRow(int height) => Math.Max(FR, Find(RowTop, FR, RowTop.Length - 1, FrozenH + SY));
        public int LastRow(int height) { int r = Find(RowTop, FR, RowTop.Length - 1, height - HY + SY - 1); return r < 0 ? RowTop.Length - 2 : r; }
        public int FirstCol(int width) => Math.Max(FC, Find(ColLeft, FC, ColLeft.Length - 1, FrozenW + SX));
        public int LastCol(int width) { int c = Find(ColLeft, FC, ColLeft.Length - 1, width - HX + SX - 1); return c < 0 ? ColLeft.Length - 2 : c; }
    }

    // Paints cells of a sheet; printing may use it with its own layout.
    internal static class CellPainter
    {
        public static void Paint(System.Drawing.Graphics g, Worksheet ws, SheetLayout l, int r0, int r1, int c0, int c1, bool gridLines)
        {
            if (r1 < r0 || c1 < c0 || r0 < 0 || c0 < 0) return;
            if (gridLines)
                using (var p = new Pen(Color.FromArgb(208, 215, 229)))
                {
                    for (int r = r0; r <= r1 + 1; r++) g.DrawLine(p, l.X(c0), l.Y(r) - 1, l.X(c1 + 1), l.Y(r) - 1);
                    for (int c = c0; c <= c1 + 1; c++) g.DrawLine(p, l.X(c) - 1, l.Y(r0), l.X(c) - 1, l.Y(r1 + 1));
                }
            var area = new RangePosition(r0, c0, r1 - r0 + 1, c1 - c0 + 1);
            foreach (var m in ws.merges.Where(m => m.IntersectWith(area)))
            {
                var s = ws.GetCell(m.Row, m.Col)?.style;
                using (var b = new SolidBrush(s == null || s.BackColor.IsEmpty ? Color.White : s.BackColor)) g.FillRectangle(b, l.Rect(m.Row, m.Col, m.Rows, m.Cols));
            }
            var cells = ws.cells.Values.Where(c => (area.Contains(c.Row, c.Column) || c.IsMergedCell && ws.GetMerge(c.Row, c.Column).Value.IntersectWith(area))
                && ws.IsRowVisible(c.Row) && ws.IsColumnVisible(c.Column)).ToList();
            foreach (var c in cells)
                if (c.style != null && !c.style.BackColor.IsEmpty && ws.GetMerge(c.Row, c.Column) == null)
                    using (var b = new SolidBrush(c.style.BackColor)) g.FillRectangle(b, l.Rect(c.Row, c.Column));
            foreach (var c in cells)
            {
                var m = ws.GetMerge(c.Row, c.Column);
                if (m != null && !c.IsMergedCell) continue;
                var rc = m == null ? l.Rect(c.Row, c.Column) : l.Rect(m.Value.Row, m.Value.Col, m.Value.Rows, m.Value.Cols);
                if (c.body != null) { c.body.OnPaint(g, rc); continue; }
                DrawText(g, ws, c, rc);
            }
            for (int r = r0; r <= r1 + 1; r++)
                for (int c = c0; c <= c1; c++) { var b = ws.HBorder(r, c); if (b != null) Line(g, b, l.X(c) - 1, l.Y(r) - 1, l.X(c + 1) - 1, l.Y(r) - 1); }
            for (int r = r0; r <= r1; r++)
                for (int c = c0; c <= c1 + 1; c++) { var b = ws.VBorder(r, c); if (b != null) Line(g, b, l.X(c) - 1, l.Y(r) - 1, l.X(c) - 1, l.Y(r + 1) - 1); }
        }

        static void Line(System.Drawing.Graphics g, RangeBorderStyle b, int x1, int y1, int x2, int y2)
        {
            using (var p = new Pen((Color)b.Color, b.Style == BorderLineStyle.BoldSolid ? 2 : 1))
            {
                if (b.Style == BorderLineStyle.Dotted) p.DashStyle = DashStyle.Dot;
                if (b.Style == BorderLineStyle.Dashed) p.DashStyle = DashStyle.Dash;
                g.DrawLine(p, x1, y1, x2, y2);
            }
        }

        static void DrawText(System.Drawing.Graphics g, Worksheet ws, Cell c, Rectangle rc)
        {
            var text = ws.GetCellText(c.Row, c.Column);
            if (string.IsNullOrEmpty(text) || rc.Width <= 0 || rc.Height <= 0) return;
            var s = c.style ?? Worksheet.DefaultStyle;
            var sf = new StringFormat(StringFormatFlags.NoClip);
            bool number = c.data != null && !(c.data is string) && Worksheet.TryNumber(c.data, out _);
            sf.Alignment = s.HAlign == ReoGridHorAlign.Center ? StringAlignment.Center
                : s.HAlign == ReoGridHorAlign.Right || s.HAlign == ReoGridHorAlign.General && number ? StringAlignment.Far : StringAlignment.Near;
            sf.LineAlignment = s.VAlign == ReoGridVerAlign.Top ? StringAlignment.Near : s.VAlign == ReoGridVerAlign.Bottom ? StringAlignment.Far : StringAlignment.Center;
            if (s.TextWrapMode == TextWrapMode.NoWrap) sf.FormatFlags |= StringFormatFlags.NoWrap;
            var state = g.Save();
            g.SetClip(rc, CombineMode.Intersect);
            using (var f = ws.CellFont(s))
            using (var b = new SolidBrush(s.TextColor.IsEmpty ? Color.Black : s.TextColor))
            {
                var box = new RectangleF(rc.X + 2, rc.Y + 1, rc.Width - 4, rc.Height - 2);
                if (s.RotateAngle != 0)
                {
                    g.TranslateTransform(rc.X + rc.Width / 2f, rc.Y + rc.Height / 2f);
                    g.RotateTransform(-s.RotateAngle);
                    sf.FormatFlags |= StringFormatFlags.NoWrap;
                    g.DrawString(text, f, b, 0, 0, new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center });
                }
                else g.DrawString(text, f, b, box, sf);
            }
            g.Restore(state);
        }
    }

    public partial class ReoGridControl
    {
        const int TabH = 24;
        readonly TextBox editor = new TextBox { Visible = false, BorderStyle = BorderStyle.FixedSingle };
        readonly VScrollBar vbar = new VScrollBar();
        readonly HScrollBar hbar = new HScrollBar();
        CellPosition editPos;
        bool editing, dragging;
        int resizeCol = -1, resizeRow = -1, dragStart;
        CellPosition anchor;

        // Hooks for floating objects and header drop-downs: origin is where sheet pixel (0, 0) of the scrolled cell area lies.
        partial void PaintOverlays(System.Drawing.Graphics g, Worksheet ws, Point origin);
        partial void OnColumnHeaderMouseDown(Worksheet ws, int col, Rectangle headerRect, Point mouse, ref bool handled);
        internal Rectangle ColumnHeaderRect(int col) { var l = Geo(); return new Rectangle(l.X(col), 0, l.ColLeft[col + 1] - l.ColLeft[col], l.HY); }

        partial void InitView()
        {
            TabStop = true;
            Controls.Add(editor); Controls.Add(vbar); Controls.Add(hbar);
            editor.KeyDown += (s, e) =>
            {
                if (e.KeyCode == Keys.Enter || e.KeyCode == Keys.Tab) { e.Handled = e.SuppressKeyPress = true; EndEdit(true); MoveFocus(e.KeyCode == Keys.Tab ? 0 : 1, e.KeyCode == Keys.Tab ? 1 : 0, false); Focus(); }
                else if (e.KeyCode == Keys.Escape) { e.Handled = e.SuppressKeyPress = true; EndEdit(false); Focus(); }
            };
            editor.KeyPress += (s, e) =>
            {
                if (char.IsControl(e.KeyChar) || current == null) return;
                var a = new CellEditCharInputEventArgs(current.GetCell(editPos), e.KeyChar);
                current.RaiseCharInput(a);
                e.KeyChar = (char)a.InputChar;
            };
            editor.Leave += (s, e) => EndEdit(true);
            vbar.Scroll += (s, e) => ScrollTo(current?.ScrollX ?? 0, e.NewValue);
            hbar.Scroll += (s, e) => ScrollTo(e.NewValue, current?.ScrollY ?? 0);
        }
        partial void OnSettingsChanged() => Invalidate();

        SheetLayout Geo() => new SheetLayout(current);
        Rectangle ViewArea => new Rectangle(0, 0, Width - (vbar.Visible ? vbar.Width : 0), Height - (SheetTabVisible ? TabH : 0) - (hbar.Visible ? hbar.Height : 0));

        void UpdateBars(SheetLayout l)
        {
            var v = ViewArea;
            vbar.Visible = HasSettings(WorkbookSettings.View_ShowVerScroll);
            hbar.Visible = HasSettings(WorkbookSettings.View_ShowHorScroll);
            vbar.SetBounds(Width - vbar.Width, 0, vbar.Width, Math.Max(0, Height - (SheetTabVisible ? TabH : 0)));
            hbar.SetBounds(0, v.Bottom, v.Width, hbar.Height);
            int vmax = Math.Max(0, l.RowTop[l.RowTop.Length - 1] - l.FrozenH), hmax = Math.Max(0, l.ColLeft[l.ColLeft.Length - 1] - l.FrozenW);
            int vpage = Math.Max(1, v.Height - l.HY - l.FrozenH), hpage = Math.Max(1, v.Width - l.HX - l.FrozenW);
            if (vbar.Maximum != vmax) vbar.Maximum = vmax;
            if (vbar.LargeChange != vpage) vbar.LargeChange = vpage;
            if (hbar.Maximum != hmax) hbar.Maximum = hmax;
            if (hbar.LargeChange != hpage) hbar.LargeChange = hpage;
            vbar.SmallChange = 20; hbar.SmallChange = 70;
            vbar.Value = Math.Min(Math.Max(0, current.ScrollY), vmax); hbar.Value = Math.Min(Math.Max(0, current.ScrollX), hmax);
        }

        void ScrollTo(int x, int y)
        {
            if (current == null) return;
            var l = Geo();
            var v = ViewArea;
            x = Math.Max(0, Math.Min(x, l.ColLeft[l.ColLeft.Length - 1] - l.FrozenW - (v.Width - l.HX - l.FrozenW) + 1));
            y = Math.Max(0, Math.Min(y, l.RowTop[l.RowTop.Length - 1] - l.FrozenH - (v.Height - l.HY - l.FrozenH) + 1));
            int dx = x - current.ScrollX, dy = y - current.ScrollY;
            if (dx == 0 && dy == 0) return;
            EndEdit(true);
            current.ScrollX = x; current.ScrollY = y;
            Invalidate();
            RaiseScrolled(dx, dy);
        }
        public void ScrollCurrentWorksheet(float x, float y) { if (current != null) ScrollTo(current.ScrollX + (int)x, current.ScrollY + (int)y); }

        internal void ScrollToCell(Worksheet ws, int row, int col)
        {
            if (ws != current || row < 0 || col < 0 || row >= ws.RowCount || col >= ws.ColumnCount) return;
            var l = Geo();
            var v = ViewArea;
            int x = ws.ScrollX, y = ws.ScrollY;
            if (col >= l.FC)
            {
                int left = l.ColLeft[col] - l.FrozenW, right = l.ColLeft[col + 1] - l.FrozenW, w = v.Width - l.HX - l.FrozenW;
                if (left < x) x = left; else if (right > x + w) x = Math.Min(left, right - w);
            }
            if (row >= l.FR)
            {
                int top = l.RowTop[row] - l.FrozenH, bottom = l.RowTop[row + 1] - l.FrozenH, h = v.Height - l.HY - l.FrozenH;
                if (top < y) y = top; else if (bottom > y + h) y = Math.Min(top, bottom - h);
            }
            ScrollTo(x, y);
        }

        internal RangePosition VisibleRange(Worksheet ws)
        {
            if (ws != current || ws.RowCount == 0 || ws.ColumnCount == 0) return new RangePosition(0, 0, 1, 1);
            var l = Geo();
            var v = ViewArea;
            int r0 = ws.FreezePos.Row > 0 ? 0 : l.FirstRow(v.Height), c0 = ws.FreezePos.Col > 0 ? 0 : l.FirstCol(v.Width);
            int r1 = l.LastRow(v.Height), c1 = l.LastCol(v.Width);
            return new RangePosition(r0, c0, Math.Max(1, r1 - r0 + 1), Math.Max(1, c1 - c0 + 1));
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            var g = e.Graphics;
            g.Clear(Color.White);
            if (current != null && current.RowCount > 0 && current.ColumnCount > 0)
            {
                var ws = current;
                var l = Geo();
                UpdateBars(l);
                var v = ViewArea;
                bool grid = ws.HasSettings(WorksheetSettings.View_ShowGridLine);
                int fr1 = l.FR - 1, fc1 = l.FC - 1, r0 = l.FirstRow(v.Height), r1 = l.LastRow(v.Height), c0 = l.FirstCol(v.Width), c1 = l.LastCol(v.Width);
                var body = new Rectangle(l.HX + l.FrozenW, l.HY + l.FrozenH, v.Width - l.HX - l.FrozenW, v.Height - l.HY - l.FrozenH);
                void Part(Rectangle clip, int a, int b, int c, int d)
                {
                    var st = g.Save();
                    g.SetClip(clip);
                    CellPainter.Paint(g, ws, l, a, b, c, d, grid);
                    g.Restore(st);
                }
                Part(body, r0, r1, c0, c1);
                Part(new Rectangle(l.HX, body.Y, l.FrozenW, body.Height), r0, r1, 0, fc1);
                Part(new Rectangle(body.X, l.HY, body.Width, l.FrozenH), 0, fr1, c0, c1);
                Part(new Rectangle(l.HX, l.HY, l.FrozenW, l.FrozenH), 0, fr1, 0, fc1);
                if (ws.HasSettings(WorksheetSettings.View_ShowPageBreaks))
                    using (var p = new Pen(Color.Blue) { DashStyle = DashStyle.Dash })
                    {
                        foreach (var r in ws.PageBreakRows.Where(r => r <= ws.RowCount)) g.DrawLine(p, l.HX, l.Y(r) - 1, v.Width, l.Y(r) - 1);
                        foreach (var c in ws.PageBreakCols.Where(c => c <= ws.ColumnCount)) g.DrawLine(p, l.X(c) - 1, l.HY, l.X(c) - 1, v.Height);
                    }
                var st2 = g.Save();
                g.SetClip(new Rectangle(l.HX, l.HY, v.Width - l.HX, v.Height - l.HY));
                var sel = ws.FixRange(ws.SelectionRange);
                if (!sel.IsEmpty)
                {
                    var rc = l.Rect(sel.Row, sel.Col, sel.Rows, sel.Cols);
                    using (var b = new SolidBrush(Color.FromArgb(40, 51, 153, 255))) g.FillRectangle(b, rc);
                    using (var p = new Pen(Color.FromArgb(33, 115, 70), 2)) g.DrawRectangle(p, rc.X - 1, rc.Y - 1, rc.Width, rc.Height);
                }
                g.Restore(st2);
                PaintHeaders(g, ws, l, v, r0, r1, c0, c1);
                g.SetClip(v);
                PaintOverlays(g, ws, new Point(l.HX - l.SX, l.HY - l.SY));
                g.ResetClip();
                ws.RaiseDrawCell(new DrawCellEventArgs(g, Math.Min(r0, l.FR > 0 ? 0 : r0), Math.Min(c0, l.FC > 0 ? 0 : c0), r1, c1));
            }
            if (SheetTabVisible) PaintTabs(g);
            base.OnPaint(e);
        }

        void PaintHeaders(System.Drawing.Graphics g, Worksheet ws, SheetLayout l, Rectangle v, int r0, int r1, int c0, int c1)
        {
            var sel = ws.FixRange(ws.SelectionRange);
            using (var f = new Font(Font.FontFamily, 8.5f))
            using (var sf = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center, FormatFlags = StringFormatFlags.NoWrap })
            using (var line = new Pen(Color.FromArgb(180, 185, 195)))
            using (var back = new SolidBrush(Color.FromArgb(240, 242, 245)))
            using (var hi = new SolidBrush(Color.FromArgb(210, 225, 240)))
            {
                void Head(Rectangle rc, string t, bool on)
                {
                    g.FillRectangle(on ? hi : back, rc);
                    g.DrawRectangle(line, rc.X - 1, rc.Y - 1, rc.Width, rc.Height);
                    g.DrawString(t, f, Brushes.Black, rc, sf);
                }
                if (l.HY > 0)
                {
                    g.SetClip(new Rectangle(l.HX, 0, v.Width - l.HX, l.HY));
                    foreach (var c in Enumerable.Range(0, l.FC).Concat(Enumerable.Range(c0, Math.Max(0, c1 - c0 + 1))))
                        if (ws.IsColumnVisible(c))
                        {
                            if (c >= l.FC) g.SetClip(new Rectangle(l.HX + l.FrozenW, 0, v.Width - l.HX - l.FrozenW, l.HY));
                            Head(new Rectangle(l.X(c), 0, l.ColLeft[c + 1] - l.ColLeft[c], l.HY), ws.ColumnHeaders[c].Text ?? Utility.RGUtility.GetAlphaChar(c), c >= sel.Col && c <= sel.EndCol);
                        }
                }
                if (l.HX > 0)
                {
                    g.SetClip(new Rectangle(0, l.HY, l.HX, v.Height - l.HY));
                    foreach (var r in Enumerable.Range(0, l.FR).Concat(Enumerable.Range(r0, Math.Max(0, r1 - r0 + 1))))
                        if (ws.IsRowVisible(r))
                        {
                            if (r >= l.FR) g.SetClip(new Rectangle(0, l.HY + l.FrozenH, l.HX, v.Height - l.HY - l.FrozenH));
                            Head(new Rectangle(0, l.Y(r), l.HX, l.RowTop[r + 1] - l.RowTop[r]), ws.RowHeaders[r].Text ?? (r + 1).ToString(), r >= sel.Row && r <= sel.EndRow);
                        }
                }
                g.ResetClip();
                if (l.HX > 0 && l.HY > 0) Head(new Rectangle(0, 0, l.HX, l.HY), "", false);
            }
        }

        Rectangle TabRect(int i) => new Rectangle(4 + i * SheetTabWidth, Height - TabH, SheetTabWidth, TabH - 2);
        void PaintTabs(System.Drawing.Graphics g)
        {
            g.FillRectangle(SystemBrushes.Control, 0, Height - TabH, Width, TabH);
            using (var sf = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center, Trimming = StringTrimming.EllipsisCharacter, FormatFlags = StringFormatFlags.NoWrap })
            {
                for (int i = 0; i < sheets.Count; i++)
                {
                    var rc = TabRect(i);
                    g.FillRectangle(sheets[i] == current ? Brushes.White : SystemBrushes.ControlLight, rc);
                    g.DrawRectangle(SystemPens.ControlDark, rc);
                    g.DrawString(sheets[i].Name, Font, Brushes.Black, rc, sf);
                }
                if (SheetTabNewButtonVisible) g.DrawString("+", Font, Brushes.Black, TabRect(sheets.Count), sf);
            }
        }

        // Editing a cell through a text box laid over it.
        internal bool StartEdit(string text = null)
        {
            var ws = current;
            if (ws == null || ws.HasSettings(WorksheetSettings.Edit_ReadOnly)) return false;
            var pos = ws.FocusPos;
            var cell = ws.GetCell(pos);
            if (cell != null && (cell.IsReadOnly || cell.body != null)) return false;
            ScrollToCell(ws, pos.Row, pos.Col);
            var l = Geo();
            var m = ws.GetMerge(pos.Row, pos.Col) ?? new RangePosition(pos.Row, pos.Col, 1, 1);
            var rc = l.Rect(m.Row, m.Col, m.Rows, m.Cols);
            editPos = pos;
            editing = true;
            var s = ws.GetCellStyles(pos);
            editor.Font = ws.CellFont(s);
            editor.Text = text ?? (cell == null ? "" : !string.IsNullOrEmpty(cell.Formula) ? "=" + cell.Formula : Convert.ToString(cell.data));
            editor.SetBounds(rc.X - 1, rc.Y - 1, Math.Max(rc.Width + 1, 40), Math.Max(rc.Height + 1, editor.PreferredHeight));
            editor.Visible = true;
            editor.Focus();
            editor.SelectionStart = editor.Text.Length;
            return true;
        }

        internal void EndEdit(bool apply)
        {
            if (!editing) return;
            editing = false;
            var ws = current;
            var text = editor.Text;
            editor.Visible = false;
            if (!apply || ws == null || editPos.Row >= ws.RowCount || editPos.Col >= ws.ColumnCount) return;
            object data = text;
            if (ws.HasSettings(WorksheetSettings.Edit_AutoFormatCell) && !text.StartsWith("=") && ws.GetCell(editPos)?.DataFormat != DataFormat.CellDataFormatFlag.Text && double.TryParse(text, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.CurrentCulture, out double d)) data = d;
            var a = new CellAfterEditEventArgs(ws.CreateAndGetCell(editPos), data);
            ws.RaiseAfterCellEdit(a);
            DoAction(ws, new SetCellDataAction(editPos, a.NewData));
        }

        void MoveFocus(int dr, int dc, bool extend)
        {
            var ws = current;
            var f = ws.FocusPos;
            var m = ws.GetMerge(f.Row, f.Col);
            int r = f.Row, c = f.Col;
            do r = dr > 0 && m != null ? m.Value.EndRow + 1 : r + dr; while (r > 0 && r < ws.RowCount - 1 && !ws.IsRowVisible(r));
            do c = dc > 0 && m != null ? m.Value.EndCol + 1 : c + dc; while (c > 0 && c < ws.ColumnCount - 1 && !ws.IsColumnVisible(c));
            r = Math.Max(0, Math.Min(ws.RowCount - 1, r)); c = Math.Max(0, Math.Min(ws.ColumnCount - 1, c));
            if (extend) Select(anchor, new CellPosition(r, c), false);
            else { anchor = new CellPosition(r, c); Select(anchor, anchor, true); }
            if (ws.HasSettings(WorksheetSettings.Behavior_ScrollToFocusCell)) ScrollToCell(ws, r, c);
        }

        void Select(CellPosition a, CellPosition b, bool focusB)
        {
            var ws = current;
            int r = Math.Min(a.Row, b.Row), c = Math.Min(a.Col, b.Col);
            ws.SelectionRange = new RangePosition(r, c, Math.Abs(a.Row - b.Row) + 1, Math.Abs(a.Col - b.Col) + 1);
            if (focusB) ws.FocusPos = b;
        }

        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Up: case Keys.Down: case Keys.Left: case Keys.Right: case Keys.Tab: case Keys.Enter: return true;
            }
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            var ws = current;
            if (ws == null || editing || e.Handled) return;
            var a = new BeforeCellKeyDownEventArgs(ws.FocusPos, (KeyCode)(int)e.KeyData);
            ws.RaiseBeforeKeyDown(a);
            if (a.IsCancelled) { e.Handled = true; return; }
            bool ro = ws.HasSettings(WorksheetSettings.Edit_ReadOnly), sh = e.Shift;
            e.Handled = true;
            switch (e.KeyCode)
            {
                case Keys.Up: MoveFocus(-1, 0, sh); break;
                case Keys.Down: MoveFocus(1, 0, sh); break;
                case Keys.Left: MoveFocus(0, -1, sh); break;
                case Keys.Right: MoveFocus(0, 1, sh); break;
                case Keys.Enter: MoveFocus(sh ? -1 : 1, 0, false); break;
                case Keys.Tab: MoveFocus(0, sh ? -1 : 1, false); break;
                case Keys.PageDown: MoveFocus(Math.Max(1, VisibleRange(ws).Rows - 1), 0, sh); break;
                case Keys.PageUp: MoveFocus(-Math.Max(1, VisibleRange(ws).Rows - 1), 0, sh); break;
                case Keys.F2: StartEdit(); break;
                case Keys.Delete: if (!ro) DeleteSelection(ws); break;
                case Keys.C when e.Control: ws.Copy(); break;
                case Keys.X when e.Control: if (!ro) ws.Cut(); break;
                case Keys.V when e.Control: if (!ro) ws.Paste(); break;
                case Keys.Z when e.Control: Undo(); break;
                case Keys.Y when e.Control: Redo(); break;
                case Keys.A when e.Control: ws.SelectionRange = new RangePosition(0, 0, ws.RowCount, ws.ColumnCount); break;
                default: e.Handled = false; break;
            }
        }
        void DeleteSelection(Worksheet ws)
        {
            foreach (var p in ws.Positions(ws.SelectionRange)) { var c = ws.GetCell(p); if (c != null && !c.IsReadOnly && c.data != null) c.Data = null; }
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (e.Handled || char.IsControl(e.KeyChar) || current == null || editing) return;
            var a = new CellEditCharInputEventArgs(current.GetCell(current.FocusPos), e.KeyChar);
            if (!StartEdit("")) return;
            current.RaiseCharInput(a);
            editor.Text = ((char)a.InputChar).ToString();
            editor.SelectionStart = 1;
            e.Handled = true;
        }

        enum Part { None, Cell, ColHead, RowHead, Lead, Tab }
        Part HitTest(Point p, out int row, out int col)
        {
            row = col = -1;
            if (SheetTabVisible && p.Y >= Height - TabH)
            {
                for (int i = 0; i <= sheets.Count; i++) if (TabRect(i).Contains(p)) { col = i; return Part.Tab; }
                return Part.None;
            }
            if (current == null || !ViewArea.Contains(p)) return Part.None;
            var l = Geo();
            row = l.RowAt(p.Y); col = l.ColAt(p.X);
            if (p.Y < l.HY) return p.X < l.HX ? Part.Lead : col < 0 ? Part.None : Part.ColHead;
            if (p.X < l.HX) return row < 0 ? Part.None : Part.RowHead;
            return row < 0 || col < 0 ? Part.None : Part.Cell;
        }
        // Index of the column (row) whose right (bottom) edge lies within 3 pixels of the point.
        int EdgeCol(SheetLayout l, int x) { for (int c = 0; c < current.ColumnCount; c++) if (current.IsColumnVisible(c) && Math.Abs(l.X(c + 1) - x) <= 3 && l.X(c + 1) > l.HX) return c; return -1; }
        int EdgeRow(SheetLayout l, int y) { for (int r = 0; r < current.RowCount; r++) if (current.IsRowVisible(r) && Math.Abs(l.Y(r + 1) - y) <= 3 && l.Y(r + 1) > l.HY) return r; return -1; }

        CellMouseEventArgs CellArgs(MouseEventArgs e, int r, int c) => new CellMouseEventArgs(current.GetCell(r, c), new CellPosition(r, c), e.Button, e.Location);

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            EndEdit(true);
            Focus();
            var part = HitTest(e.Location, out int r, out int c);
            var ws = current;
            bool right = e.Button == MouseButtons.Right, shift = (ModifierKeys & Keys.Shift) != 0;
            switch (part)
            {
                case Part.Tab:
                    if (c < sheets.Count) CurrentWorksheet = sheets[c];
                    else if (SheetTabNewButtonVisible) { AddWorksheet(CreateWorksheet()); CurrentWorksheet = sheets[sheets.Count - 1]; }
                    if (right && c < sheets.Count) SheetTabContextMenuStrip?.Show(this, e.Location);
                    break;
                case Part.Lead:
                    ws.SelectionRange = new RangePosition(0, 0, ws.RowCount, ws.ColumnCount);
                    if (right) LeadHeaderContextMenuStrip?.Show(this, e.Location);
                    break;
                case Part.ColHead:
                    var l = Geo();
                    if (!right && (resizeCol = EdgeCol(l, e.X)) >= 0) { dragStart = e.X - ws.ColumnHeaders[resizeCol].width; break; }
                    bool done = false;
                    OnColumnHeaderMouseDown(ws, c, ColumnHeaderRect(c), e.Location, ref done);
                    if (done) { Invalidate(); break; }
                    var sel = ws.SelectionRange;
                    if (!right || c < sel.Col || c > sel.EndCol || sel.Rows < ws.RowCount)
                    {
                        int c0 = shift ? Math.Min(anchor.Col, c) : c, c1 = shift ? Math.Max(anchor.Col, c) : c;
                        if (!shift) anchor = new CellPosition(0, c);
                        ws.SelectionRange = new RangePosition(0, c0, ws.RowCount, c1 - c0 + 1);
                    }
                    if (right) ColumnHeaderContextMenuStrip?.Show(this, e.Location); else dragging = true;
                    break;
                case Part.RowHead:
                    var lr = Geo();
                    if (!right && (resizeRow = EdgeRow(lr, e.Y)) >= 0) { dragStart = e.Y - ws.RowHeaders[resizeRow].height; break; }
                    var rs = ws.SelectionRange;
                    if (!right || r < rs.Row || r > rs.EndRow || rs.Cols < ws.ColumnCount)
                    {
                        int r0 = shift ? Math.Min(anchor.Row, r) : r, r1 = shift ? Math.Max(anchor.Row, r) : r;
                        if (!shift) anchor = new CellPosition(r, 0);
                        ws.SelectionRange = new RangePosition(r0, 0, r1 - r0 + 1, ws.ColumnCount);
                    }
                    if (right) RowHeaderContextMenuStrip?.Show(this, e.Location); else dragging = true;
                    break;
                case Part.Cell:
                    var p = new CellPosition(r, c);
                    var a = CellArgs(e, r, c);
                    if (ws.GetCell(r, c)?.body?.OnMouseDown(a) == true) { }
                    else if (right) { if (!ws.SelectionRange.Contains(r, c)) { anchor = p; Select(p, p, true); } }
                    else if (shift) Select(anchor, p, false);
                    else { anchor = p; Select(p, p, true); dragging = true; }
                    ws.RaiseMouseDown(a);
                    Invalidate();
                    break;
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            var ws = current;
            if (ws == null) return;
            if (resizeCol >= 0) { ws.ColumnHeaders[resizeCol].width = (ushort)Math.Max(0, e.X - dragStart); Invalidate(); return; }
            if (resizeRow >= 0) { ws.RowHeaders[resizeRow].height = (ushort)Math.Max(0, e.Y - dragStart); Invalidate(); return; }
            var part = HitTest(e.Location, out int r, out int c);
            if (e.Button == MouseButtons.None)
            {
                var l = Geo();
                Cursor = part == Part.ColHead && EdgeCol(l, e.X) >= 0 ? Cursors.VSplit : part == Part.RowHead && EdgeRow(l, e.Y) >= 0 ? Cursors.HSplit : Cursors.Default;
                return;
            }
            if (!dragging) return;
            var sel = ws.SelectionRange;
            if (sel.Rows == ws.RowCount && sel.Cols < ws.ColumnCount && c >= 0)
                ws.SelectionRange = new RangePosition(0, Math.Min(anchor.Col, c), ws.RowCount, Math.Abs(anchor.Col - c) + 1);
            else if (sel.Cols == ws.ColumnCount && sel.Rows < ws.RowCount && r >= 0)
                ws.SelectionRange = new RangePosition(Math.Min(anchor.Row, r), 0, Math.Abs(anchor.Row - r) + 1, ws.ColumnCount);
            else if (part == Part.Cell) Select(anchor, new CellPosition(r, c), false);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            var ws = current;
            dragging = false;
            if (ws == null) return;
            if (resizeCol >= 0) { int c = resizeCol; resizeCol = -1; ws.OnColumnsWidthChanged(c, 1); return; }
            if (resizeRow >= 0) { int r = resizeRow; resizeRow = -1; ws.OnRowsHeightChanged(r, 1); return; }
            if (HitTest(e.Location, out int row, out int col) != Part.Cell) return;
            var a = CellArgs(e, row, col);
            ws.GetCell(row, col)?.body?.OnMouseUp(a);
            ws.RaiseMouseUp(a);
            Invalidate();
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            var part = HitTest(e.Location, out int r, out int c);
            if (part == Part.Cell && e.Button == MouseButtons.Left && current.GetCell(r, c)?.body == null) StartEdit();
            else if (part == Part.ColHead) { int ec = EdgeCol(Geo(), e.X); if (ec >= 0) current.AutoFitColumnWidth(ec, true); }
            else if (part == Part.RowHead) { int er = EdgeRow(Geo(), e.Y); if (er >= 0) current.AutoFitRowHeight(er, true); }
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if (current != null) ScrollTo(current.ScrollX, current.ScrollY - e.Delta / 120 * 60);
        }

        protected override void OnResize(EventArgs e) { base.OnResize(e); Invalidate(); }
    }
}
