// Stand-in for the spreadsheet library, written from the callers: print settings, page breaks and print sessions.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Printing;
using System.Linq;
using System.Text.RegularExpressions;
using unvell.ReoGrid.Print;

namespace unvell.ReoGrid
{
    public partial class Worksheet
    {
        public PrintSettings PrintSettings { get; set; } = new PrintSettings();
        public RangePosition PrintableRange { get; set; }
        public RangePosition PrintTitles { get; set; }
        public PageBreakCollection RowPageBreaks { get; } = new PageBreakCollection();
        public PageBreakCollection ColumnPageBreaks { get; } = new PageBreakCollection();
        internal IEnumerable<int> PageBreakRows => RowPageBreaks.all.Skip(1).Take(RowPageBreaks.all.Count - 2);
        internal IEnumerable<int> PageBreakCols => ColumnPageBreaks.all.Skip(1).Take(ColumnPageBreaks.all.Count - 2);

        public int PrintPageCounts { get { AutoSplitPage(); return Pages().Count; } }

        // The range printed: PrintableRange, or every row and column up to the last one with content.
        internal RangePosition PrintRange => FixRange(PrintableRange.IsEmpty ? new RangePosition(0, 0, MaxContentRow + 1, MaxContentCol + 1) : PrintableRange);
        int RowSize(int i) => RowHeaders[i].hidden ? 0 : RowHeaders[i].height;
        int ColSize(int i) => ColumnHeaders[i].hidden ? 0 : ColumnHeaders[i].width;
        internal int TitleHeight(int firstRow)
        {
            var t = PrintTitles;
            if (t.IsEmpty || firstRow <= t.EndRow) return 0;
            return Enumerable.Range(t.Row, Math.Min(t.Rows, RowCount - t.Row)).Sum(RowSize);
        }

        // Paper less margins, in sheet pixels (96 per inch) at the page scale.
        public RectangleF GetPaperPrintBounds()
        {
            var s = PrintSettings; var m = s.Margins;
            float k = 96f / s.PageScaling;
            return new RectangleF(m.Left * k, m.Top * k, (s.PageWidth - m.Left - m.Right) * k, (s.PageHeight - m.Top - m.Bottom) * k);
        }

        public void AutoSplitPage()
        {
            var r = PrintRange; var b = GetPaperPrintBounds();
            Split(RowPageBreaks, r.Row, r.EndRow, RowSize, b.Height, TitleHeight);
            Split(ColumnPageBreaks, r.Col, r.EndCol, ColSize, b.Width, i => 0);
        }
        static void Split(PageBreakCollection pb, int start, int end, Func<int, int> size, float limit, Func<int, int> title)
        {
            pb.all.Clear();
            pb.all.Add(start);
            float used = 0;
            for (int i = start; i <= end; i++)
            {
                int s = size(i);
                if (i > start && (pb.user.Contains(i) || (used > 0 && used + s > limit))) { pb.all.Add(i); used = title(i); }
                used += s;
            }
            pb.all.Add(end + 1);
        }

        public void ClearAllPageBreaks()
        {
            RowPageBreaks.all.Clear(); RowPageBreaks.user.Clear();
            ColumnPageBreaks.all.Clear(); ColumnPageBreaks.user.Clear();
        }

        internal List<RangePosition> Pages()
        {
            if (RowPageBreaks.all.Count < 2 || ColumnPageBreaks.all.Count < 2) AutoSplitPage();
            var rs = RowPageBreaks.all.ToList(); var cs = ColumnPageBreaks.all.ToList();
            var list = new List<RangePosition>();
            bool down = PrintSettings.PageOrder == PrintPageOrder.DownThenOver;
            for (int a = 0; a < (down ? cs.Count : rs.Count) - 1; a++)
                for (int b = 0; b < (down ? rs.Count : cs.Count) - 1; b++)
                {
                    int ri = down ? b : a, ci = down ? a : b;
                    list.Add(new RangePosition(rs[ri], cs[ci], rs[ri + 1] - rs[ri], cs[ci + 1] - cs[ci]));
                }
            return list;
        }

        public void IteratePrintPages(Func<RangePosition, bool> iterator)
        {
            foreach (var p in Pages()) if (!iterator(p)) break;
        }

        public PrintSession CreatePrintSession(bool init = false) => new PrintSession(new[] { this });

        // Draws the page (titles, then the page's cells) with its top-left at (0, 0) in sheet pixels.
        // tu scales the text alone (see PrintSession.PrintPage).
        internal void DrawPage(System.Drawing.Graphics g, RangePosition page, bool grid, float tu)
        {
            var t = PrintTitles;
            int th = TitleHeight(page.Row);
            if (th > 0) DrawBlock(g, new RangePosition(t.Row, page.Col, t.Rows, page.Cols), grid, 0, tu);
            DrawBlock(g, page, grid, th, tu);
        }
        internal SizeF PageSize(RangePosition p)
        {
            p = FixRange(p);
            return new SizeF(Enumerable.Range(p.Col, p.Cols).Sum(ColSize), Enumerable.Range(p.Row, p.Rows).Sum(RowSize) + TitleHeight(p.Row));
        }

        void DrawBlock(System.Drawing.Graphics g, RangePosition r, bool grid, float y0, float tu)
        {
            r = FixRange(r);
            var xs = new float[r.Cols + 1]; var ys = new float[r.Rows + 1];
            ys[0] = y0;
            for (int i = 0; i < r.Cols; i++) xs[i + 1] = xs[i] + ColSize(r.Col + i);
            for (int i = 0; i < r.Rows; i++) ys[i + 1] = ys[i] + RowSize(r.Row + i);
            RectangleF? Rect(int row, int col)
            {
                var m = GetMerge(row, col);
                if (m != null && (m.Value.Row != row && row != r.Row || m.Value.Col != col && col != r.Col)) return null;
                float w = m == null ? ColSize(col) : Enumerable.Range(col, m.Value.EndCol - col + 1).Sum(ColSize);
                float h = m == null ? RowSize(row) : Enumerable.Range(row, m.Value.EndRow - row + 1).Sum(RowSize);
                return new RectangleF(xs[col - r.Col], ys[row - r.Row], w, h);
            }
            var cellsIn = cells.Values.Where(c => r.Contains(c.Row, c.Column)).ToList();
            foreach (var c in cellsIn)
                if (c.style != null && c.style.BackColor.A > 0 && Rect(c.Row, c.Column) is RectangleF rc)
                    using (var b = new SolidBrush(c.style.BackColor)) g.FillRectangle(b, rc);
            if (grid)
            {
                foreach (var x in xs) g.DrawLine(Pens.Silver, x, y0, x, ys[r.Rows]);
                foreach (var y in ys) g.DrawLine(Pens.Silver, 0, y, xs[r.Cols], y);
                foreach (var m in merges.Where(m => m.IntersectWith(r)))
                    if (Rect(Math.Max(m.Row, r.Row), Math.Max(m.Col, r.Col)) is RectangleF rc)
                    {
                        var c = GetCell(m.Row, m.Col);
                        using (var b = new SolidBrush(c?.style != null && c.style.BackColor.A > 0 ? c.style.BackColor : Color.White)) g.FillRectangle(b, rc.X + 0.5f, rc.Y + 0.5f, rc.Width - 1, rc.Height - 1);
                    }
            }
            var m0 = g.Transform; var me = m0.Elements;
            g.Transform = new Matrix(me[0] * tu, me[1], me[2], me[3] * tu, me[4], me[5]);
            // The style's RotateAngle is ignored, so text always prints level, whereas the library
            // prints cells through its own renderer, which draws rotated text.
            foreach (var c in cellsIn)
            {
                var text = GetCellText(c.Row, c.Column);
                if (text.Length == 0 || !(Rect(c.Row, c.Column) is RectangleF rc) || rc.Width <= 0 || rc.Height <= 0) continue;
                var s = c.Style;
                using (var f0 = CellFont(s))
                using (var f = new Font(f0.FontFamily, f0.SizeInPoints * 96f / 72f, f0.Style, GraphicsUnit.World))
                using (var b = new SolidBrush(s.TextColor.A > 0 ? s.TextColor : Color.Black))
                using (var sf = new StringFormat())
                {
                    sf.Alignment = s.HAlign == ReoGridHorAlign.Center ? StringAlignment.Center : s.HAlign == ReoGridHorAlign.Right
                        || (s.HAlign == ReoGridHorAlign.General && TryNumber(c.data, out _) && !(c.data is string)) ? StringAlignment.Far : StringAlignment.Near;
                    sf.LineAlignment = s.VAlign == ReoGridVerAlign.Top ? StringAlignment.Near : s.VAlign == ReoGridVerAlign.Middle ? StringAlignment.Center : StringAlignment.Far;
                    if (s.TextWrapMode == TextWrapMode.NoWrap) sf.FormatFlags = StringFormatFlags.NoWrap | StringFormatFlags.NoClip;
                    rc.Inflate(-2, -1);
                    g.DrawString(text, f, b, rc, sf);
                }
            }
            g.Transform = m0;
            for (int i = 0; i <= r.Rows; i++)
                for (int j = 0; j <= r.Cols; j++)
                {
                    if (j < r.Cols) Line(g, HBorder(r.Row + i, r.Col + j), xs[j], ys[i], xs[j + 1], ys[i]);
                    if (i < r.Rows) Line(g, VBorder(r.Row + i, r.Col + j), xs[j], ys[i], xs[j], ys[i + 1]);
                }
        }

        static void Line(System.Drawing.Graphics g, RangeBorderStyle s, float x1, float y1, float x2, float y2)
        {
            if (s == null || s.Style == BorderLineStyle.None) return;
            using (var p = new Pen((Color)s.Color, s.Style == BorderLineStyle.BoldSolid ? 2 : 1))
            {
                if (s.Style == BorderLineStyle.Dotted) p.DashStyle = DashStyle.Dot;
                if (s.Style == BorderLineStyle.Dashed) p.DashStyle = DashStyle.Dash;
                g.DrawLine(p, x1, y1, x2, y2);
            }
        }
    }

    public partial class ReoGridControl
    {
        public PrintSession CreatePrintSession() => new PrintSession(Worksheets.ToArray());
    }
}

namespace unvell.ReoGrid.Print
{
    public enum PrintPageOrder { DownThenOver, OverThenDown }

    // Breaks are the first row (column) of each page plus one past the last; Add sets a manual break kept by AutoSplitPage.
    public class PageBreakCollection : IEnumerable<int>
    {
        internal readonly SortedSet<int> all = new SortedSet<int>(), user = new SortedSet<int>();
        public void Add(int index) { user.Add(index); all.Add(index); }
        public IEnumerator<int> GetEnumerator() => all.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => all.GetEnumerator();
    }

    public struct PageMargins
    {
        public float _Top, _Bottom, _Left, _Right;
        public PageMargins(float top, float bottom, float left, float right) { _Top = Top = top; _Bottom = Bottom = bottom; _Left = Left = left; _Right = Right = right; }
        public float Top { get; set; }
        public float Bottom { get; set; }
        public float Left { get; set; }
        public float Right { get; set; }
    }

    // Paper sizes and margins in inches.
    public class PrintSettings
    {
        public float PageScaling { get; set; } = 1f;
        public PageMargins Margins { get; set; } = new PageMargins(1, 1, 0.75f, 0.75f);
        public PrintPageOrder PageOrder { get; set; }
        public bool ShowMargins { get; set; }
        public bool ShowGridLines { get; set; }
        public bool CenterHorizontally { get; set; }
        public bool CenterVertically { get; set; }
        public bool Landscape { get; set; }
        public string PaperName { get; set; } = "A4";
        public float PaperWidth { get; set; } = 8.27f;
        public float PaperHeight { get; set; } = 11.69f;
        public int fitToPage, fitToWidth = 1, fitToHeight = 1;
        public string oddFooter;
        internal float PageWidth => Landscape ? PaperHeight : PaperWidth;
        internal float PageHeight => Landscape ? PaperWidth : PaperHeight;
        public PrintSettings Clone() => (PrintSettings)MemberwiseClone();

        public PageSettings CreateSystemPageSettings() => new PageSettings
        {
            PaperSize = new PaperSize(PaperName, (int)Math.Round(PaperWidth * 100), (int)Math.Round(PaperHeight * 100)),
            Landscape = Landscape,
            Margins = new Margins((int)Math.Round(Margins.Left * 100), (int)Math.Round(Margins.Right * 100), (int)Math.Round(Margins.Top * 100), (int)Math.Round(Margins.Bottom * 100))
        };
        public void ApplySystemPageSettings(PageSettings ps)
        {
            Landscape = ps.Landscape;
            PaperName = ps.PaperSize.PaperName;
            PaperWidth = ps.PaperSize.Width / 100f;
            PaperHeight = ps.PaperSize.Height / 100f;
            Margins = new PageMargins(ps.Margins.Top / 100f, ps.Margins.Bottom / 100f, ps.Margins.Left / 100f, ps.Margins.Right / 100f);
        }
    }

    // Prints the pages of its worksheets in order; the printer's page range, current page (the focused cell's page) apply.
    public class PrintSession : IDisposable
    {
        readonly Worksheet[] sheets;
        List<(Worksheet ws, RangePosition page, int no, int count)> pages;
        int index;
        public PrintDocument PrintDocument { get; } = new PrintDocument();

        public PrintSession(Worksheet[] sheets)
        {
            this.sheets = sheets;
            foreach (var ws in sheets) ws.AutoSplitPage();
            var s = sheets[0].PrintSettings;
            PrintDocument.DefaultPageSettings.PaperSize = new PaperSize(s.PaperName, (int)Math.Round(s.PaperWidth * 100), (int)Math.Round(s.PaperHeight * 100));
            PrintDocument.DefaultPageSettings.Landscape = s.Landscape;
            PrintDocument.BeginPrint += BeginPrint;
            PrintDocument.QueryPageSettings += (o, e) => { if (index < pages.Count) e.PageSettings.Landscape = pages[index].ws.PrintSettings.Landscape; };
            PrintDocument.PrintPage += PrintPage;
        }

        void BeginPrint(object sender, PrintEventArgs e)
        {
            pages = new List<(Worksheet, RangePosition, int, int)>();
            foreach (var ws in sheets)
            {
                ws.AutoSplitPage();
                var list = ws.Pages();
                for (int i = 0; i < list.Count; i++) pages.Add((ws, list[i], i + 1, list.Count));
            }
            var p = PrintDocument.PrinterSettings;
            if (p.PrintRange == PrintRange.SomePages)
                pages = pages.Where((x, i) => i + 1 >= p.FromPage && i + 1 <= p.ToPage).ToList();
            else if (p.PrintRange == PrintRange.CurrentPage)
                pages = pages.Where(x => x.ws == sheets[0] && x.page.Contains(x.ws.FocusPos.Row, x.ws.FocusPos.Col)).Take(1).ToList();
            index = 0;
        }

        void PrintPage(object sender, PrintPageEventArgs e)
        {
            if (pages.Count == 0) return;
            var (ws, page, no, count) = pages[index];
            var s = ws.PrintSettings; var m = s.Margins;
            var g = e.Graphics;
            var st = g.Save();
            // Mono's printer surface takes text coordinates (not a transform's offsets, not lines) as points, not hundredths of an inch.
            float u = !PrintDocument.PrintController.IsPreview && Type.GetType("Mono.Runtime") != null ? 0.72f : 1f;
            float k = s.PageScaling * 100f / 96f, left = m.Left * 100, top = m.Top * 100;
            g.Transform = new Matrix(u, 0, 0, u, 0, 0);
            float aw = (s.PageWidth - m.Left - m.Right) * 100, ah = (s.PageHeight - m.Top - m.Bottom) * 100;
            if (s.ShowMargins && PrintDocument.PrintController.IsPreview)
                using (var pen = new Pen(Color.LightGray) { DashStyle = DashStyle.Dash }) g.DrawRectangle(pen, left, top, aw, ah);
            var size = ws.PageSize(page);
            if (s.CenterHorizontally) left += Math.Max(0, (aw - size.Width * k) / 2);
            if (s.CenterVertically) top += Math.Max(0, (ah - size.Height * k) / 2);
            if (!string.IsNullOrEmpty(s.oddFooter))
            {
                var text = Regex.Replace(s.oddFooter.Replace("&P", no.ToString()).Replace("&N", count.ToString()), @"&\s*[LCR]", "").Trim();
                using (var f = new Font("Arial", 12.5f, GraphicsUnit.World))
                using (var sf = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center })
                    g.DrawString(text, f, Brushes.Black, new PointF(s.PageWidth * 50, (s.PageHeight - m.Bottom / 2) * 100), sf);
            }
            g.Transform = new Matrix(k, 0, 0, k, left, top);
            ws.DrawPage(g, page, s.ShowGridLines, u);
            g.Restore(st);
            e.HasMorePages = ++index < pages.Count;
        }

        public void Print() => PrintDocument.Print();
        public void Dispose() => PrintDocument.Dispose();
    }
}

namespace unvell.ReoGrid.LangRes
{
    public static class LangResource
    {
        /// <summary>
        /// This stub always gives the English word, whereas the library's language resources give
        /// the text for the current UI language.
        /// </summary>
        public static string Inch => "inch";
    }
}
