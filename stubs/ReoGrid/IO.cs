// Stand-in for the spreadsheet library, written from the callers: loading and saving workbooks as .xlsx (through ClosedXML).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text.RegularExpressions;
using ClosedXML.Excel;
using unvell.ReoGrid.DataFormat;
using unvell.ReoGrid.Print;

namespace unvell.ReoGrid
{
    public partial class ReoGridControl
    {
        // Excel paper codes with their names and sizes in inches.
        static readonly (int code, string name, float w, float h)[] papers =
            { (1, "Letter", 8.5f, 11f), (5, "Legal", 8.5f, 14f), (8, "A3", 11.69f, 16.54f), (9, "A4", 8.27f, 11.69f), (11, "A5", 5.83f, 8.27f), (13, "B5", 7.17f, 10.12f) };
        static readonly (BorderLineStyle s, XLBorderStyleValues x)[] lines =
            { (BorderLineStyle.Solid, XLBorderStyleValues.Thin), (BorderLineStyle.Dotted, XLBorderStyleValues.Dotted), (BorderLineStyle.Dashed, XLBorderStyleValues.Dashed), (BorderLineStyle.BoldSolid, XLBorderStyleValues.Medium) };
        const int DefaultWidth = 70, DefaultHeight = 20;
        static double WidthToChars(int px) => Math.Max(0, (px - 5) / 7.0);
        static ushort CharsToWidth(double w) => (ushort)Math.Round(w * 7 + 5);

        public void Save(string path)
        {
            EndEdit(true);
            using (var wb = new XLWorkbook())
            {
                foreach (var ws in Worksheets) SaveSheet(ws, wb.Worksheets.Add(ws.Name));
                wb.SaveAs(path);
            }
        }

        static void SaveSheet(Worksheet ws, IXLWorksheet x)
        {
            x.ColumnWidth = WidthToChars(DefaultWidth);
            x.RowHeight = DefaultHeight * 0.75;
            x.ShowGridLines = ws.HasSettings(WorksheetSettings.View_ShowGridLine);
            x.ShowRowColHeaders = ws.HasSettings(WorksheetSettings.View_ShowRowHeader) && ws.HasSettings(WorksheetSettings.View_ShowColumnHeader);
            for (int i = 0; i < ws.ColumnCount; i++)
            {
                var h = ws.ColumnHeaders[i];
                if (h.width != DefaultWidth) x.Column(i + 1).Width = WidthToChars(h.width);
                if (h.hidden) x.Column(i + 1).Hide();
            }
            for (int i = 0; i < ws.RowCount; i++)
            {
                var h = ws.RowHeaders[i];
                if (h.height != DefaultHeight) x.Row(i + 1).Height = h.height * 0.75;
                if (h.hidden) x.Row(i + 1).Hide();
            }
            foreach (var c in ws.cells.Values)
            {
                var xc = x.Cell(c.Row + 1, c.Column + 1);
                if (!string.IsNullOrEmpty(c.Formula)) xc.FormulaA1 = c.Formula;
                else if (c.data is string s) xc.Value = s;
                else if (c.data is bool b) xc.Value = b;
                else if (c.data is DateTime d) xc.Value = d;
                else if (c.data != null && Worksheet.TryNumber(c.data, out double v)) xc.Value = v;
                else if (c.data != null) xc.Value = Convert.ToString(c.data);
                var f = NumberFormat(c.DataFormat, c.DataFormatArgs);
                if (f != null) xc.Style.NumberFormat.Format = f;
                if (c.style == null) continue;
                var st = c.style; var xs = xc.Style;
                xs.Font.FontName = st.FontName ?? Worksheet.DefaultStyle.FontName;
                xs.Font.FontSize = st.FontSize > 0 ? st.FontSize : Worksheet.DefaultStyle.FontSize;
                xs.Font.Bold = st.Bold; xs.Font.Italic = st.Italic; xs.Font.Strikethrough = st.Strikethrough;
                xs.Font.Underline = st.Underline ? XLFontUnderlineValues.Single : XLFontUnderlineValues.None;
                if (st.TextColor.A > 0) xs.Font.FontColor = XLColor.FromColor(st.TextColor);
                if (st.BackColor.A > 0) xs.Fill.SetBackgroundColor(XLColor.FromColor(st.BackColor));
                xs.Alignment.Horizontal = new[] { XLAlignmentHorizontalValues.General, XLAlignmentHorizontalValues.Left, XLAlignmentHorizontalValues.Center,
                    XLAlignmentHorizontalValues.Right, XLAlignmentHorizontalValues.Distributed }[(int)st.HAlign];
                xs.Alignment.Vertical = st.VAlign == ReoGridVerAlign.Top ? XLAlignmentVerticalValues.Top : st.VAlign == ReoGridVerAlign.Middle ? XLAlignmentVerticalValues.Center : XLAlignmentVerticalValues.Bottom;
                xs.Alignment.WrapText = st.TextWrapMode != TextWrapMode.NoWrap;
                xs.Alignment.TextRotation = (int)st.RotateAngle;
            }
            foreach (var kv in ws.hBorders) Border(x, kv.Key, kv.Value, true);
            foreach (var kv in ws.vBorders) Border(x, kv.Key, kv.Value, false);
            foreach (var m in ws.merges) x.Range(m.Row + 1, m.Col + 1, m.EndRow + 1, m.EndCol + 1).Merge();

            var p = x.PageSetup; var ps = ws.PrintSettings;
            p.PageOrientation = ps.Landscape ? XLPageOrientation.Landscape : XLPageOrientation.Portrait;
            var paper = papers.FirstOrDefault(q => string.Equals(q.name, ps.PaperName, StringComparison.OrdinalIgnoreCase));
            if (paper.code > 0) p.PaperSize = (XLPaperSize)paper.code;
            p.Margins.Top = ps.Margins.Top; p.Margins.Bottom = ps.Margins.Bottom; p.Margins.Left = ps.Margins.Left; p.Margins.Right = ps.Margins.Right;
            if (ps.fitToPage == 1) p.FitToPages(ps.fitToWidth, ps.fitToHeight); else p.Scale = (int)Math.Round(ps.PageScaling * 100);
            p.PageOrder = ps.PageOrder == PrintPageOrder.DownThenOver ? XLPageOrderValues.DownThenOver : XLPageOrderValues.OverThenDown;
            p.ShowGridlines = ps.ShowGridLines;
            p.CenterHorizontally = ps.CenterHorizontally; p.CenterVertically = ps.CenterVertically;
            if (!string.IsNullOrEmpty(ps.oddFooter)) p.Footer.Center.AddText(ps.oddFooter, XLHFOccurrence.OddPages);
            var pr = ws.PrintableRange;
            if (!pr.IsEmpty) p.PrintAreas.Add(pr.Row + 1, pr.Col + 1, pr.EndRow + 1, pr.EndCol + 1);
            if (!ws.PrintTitles.IsEmpty) p.SetRowsToRepeatAtTop(ws.PrintTitles.Row + 1, ws.PrintTitles.EndRow + 1);
            foreach (var r in ws.RowPageBreaks.user) p.AddHorizontalPageBreak(r);
        }

        static void Border(IXLWorksheet x, long key, RangeBorderStyle s, bool top)
        {
            int r = (int)(key >> 32), c = (int)(uint)key;
            var b = x.Cell(r + 1, c + 1).Style.Border;
            var l = lines.FirstOrDefault(q => q.s == s.Style).x;
            var color = XLColor.FromColor(s.Color);
            if (top) { b.TopBorder = l; b.TopBorderColor = color; }
            else { b.LeftBorder = l; b.LeftBorderColor = color; }
        }

        static string NumberFormat(CellDataFormatFlag f, object args)
        {
            if (f == CellDataFormatFlag.Text) return "@";
            if (f == CellDataFormatFlag.DateTime) return "dd.mm.yyyy";
            // Only text, date and number formats are written. A cell with any other format, such
            // as ReoGrid's percent or currency format, is saved with no number format, where
            // ReoGrid writes one.
            if (f != CellDataFormatFlag.Number) return null;
            var a = args as NumberDataFormatter.NumberFormatArgs ?? new NumberDataFormatter.NumberFormatArgs();
            var n = (a.UseSeparator ? "#,##0" : "0") + (a.DecimalPlaces > 0 ? "." + new string('0', a.DecimalPlaces) : "");
            return a.HideZero ? n + ";-" + n + ";" : n;
        }

        public void Load(string path)
        {
            EndEdit(true);
            var old = Worksheets.ToList();
            using (var wb = new XLWorkbook(path))
                foreach (var x in wb.Worksheets)
                {
                    var last = x.LastCellUsed(XLCellsUsedOptions.All)?.Address;
                    var ws = new Worksheet(x.Name, Math.Max(200, last?.RowNumber + 1 ?? 0), Math.Max(100, last?.ColumnNumber + 1 ?? 0));
                    LoadSheet(ws, x);
                    AddWorksheet(ws);
                }
            if (Worksheets.Count > old.Count) CurrentWorksheet = Worksheets[old.Count];
            foreach (var ws in old) RemoveWorksheet(ws);
            ClearActionHistory();
        }

        static void LoadSheet(Worksheet ws, IXLWorksheet x)
        {
            ws.SetSettings(WorksheetSettings.View_ShowGridLine, x.ShowGridLines);
            ws.SetSettings(WorksheetSettings.View_ShowHeaders, x.ShowRowColHeaders);
            for (int i = 0; i < ws.ColumnCount; i++)
            {
                var xc = x.Column(i + 1);
                ws.ColumnHeaders[i].width = CharsToWidth(xc.Width);
                ws.ColumnHeaders[i].hidden = xc.IsHidden;
            }
            for (int i = 0; i < ws.RowCount; i++)
            {
                var xr = x.Row(i + 1);
                ws.RowHeaders[i].height = (ushort)Math.Round(xr.Height / 0.75);
                ws.RowHeaders[i].hidden = xr.IsHidden;
            }
            var formulas = new List<(Cell, string)>();
            foreach (var xc in x.CellsUsed(XLCellsUsedOptions.All))
            {
                int r = xc.Address.RowNumber - 1, c = xc.Address.ColumnNumber - 1;
                var v = xc.HasFormula ? xc.CachedValue : xc.Value;
                var cell = ws.CreateAndGetCell(r, c);
                object data = v.Type == XLDataType.Blank ? null : v.Type == XLDataType.Number ? v.GetNumber() : v.Type == XLDataType.Boolean ? v.GetBoolean()
                    : v.Type == XLDataType.DateTime ? v.GetDateTime() : (object)v.ToString();
                if (data != null) ws.SetCellData(r, c, data);
                if (xc.HasFormula) formulas.Add((cell, xc.FormulaA1));
                var xs = xc.Style;
                LoadFormat(cell, xs.NumberFormat);
                var st = new WorksheetRangeStyle(Worksheet.DefaultStyle)
                {
                    Flag = PlainStyleFlag.All, FontName = xs.Font.FontName, FontSize = (float)xs.Font.FontSize, Bold = xs.Font.Bold, Italic = xs.Font.Italic,
                    Underline = xs.Font.Underline != XLFontUnderlineValues.None, Strikethrough = xs.Font.Strikethrough,
                    HAlign = xs.Alignment.Horizontal == XLAlignmentHorizontalValues.Left ? ReoGridHorAlign.Left : xs.Alignment.Horizontal == XLAlignmentHorizontalValues.Center ? ReoGridHorAlign.Center
                        : xs.Alignment.Horizontal == XLAlignmentHorizontalValues.Right ? ReoGridHorAlign.Right : xs.Alignment.Horizontal == XLAlignmentHorizontalValues.Distributed ? ReoGridHorAlign.DistributedIndent : ReoGridHorAlign.General,
                    VAlign = xs.Alignment.Vertical == XLAlignmentVerticalValues.Top ? ReoGridVerAlign.Top : xs.Alignment.Vertical == XLAlignmentVerticalValues.Center ? ReoGridVerAlign.Middle : ReoGridVerAlign.Bottom,
                    TextWrapMode = xs.Alignment.WrapText ? TextWrapMode.WordBreak : TextWrapMode.NoWrap, RotateAngle = xs.Alignment.TextRotation
                };
                if (xs.Font.FontColor.ColorType == XLColorType.Color) st.TextColor = xs.Font.FontColor.Color;
                if (xs.Fill.PatternType == XLFillPatternValues.Solid && xs.Fill.BackgroundColor.ColorType == XLColorType.Color) st.BackColor = xs.Fill.BackgroundColor.Color;
                ws.SetRangeStyles(new RangePosition(r, c, 1, 1), st);
                var b = xs.Border; var one = new RangePosition(r, c, 1, 1);
                LoadBorder(ws, one, BorderPositions.Top, b.TopBorder, b.TopBorderColor);
                LoadBorder(ws, one, BorderPositions.Bottom, b.BottomBorder, b.BottomBorderColor);
                LoadBorder(ws, one, BorderPositions.Left, b.LeftBorder, b.LeftBorderColor);
                LoadBorder(ws, one, BorderPositions.Right, b.RightBorder, b.RightBorderColor);
            }
            foreach (var (cell, f) in formulas) cell.Formula = f;
            foreach (var m in x.MergedRanges)
                ws.MergeRange(m.RangeAddress.FirstAddress.RowNumber - 1, m.RangeAddress.FirstAddress.ColumnNumber - 1, m.RowCount(), m.ColumnCount());

            var p = x.PageSetup; var ps = ws.PrintSettings;
            ps.Landscape = p.PageOrientation == XLPageOrientation.Landscape;
            var paper = papers.FirstOrDefault(q => q.code == (int)p.PaperSize);
            if (paper.code > 0) { ps.PaperName = paper.name; ps.PaperWidth = paper.w; ps.PaperHeight = paper.h; }
            ps.Margins = new PageMargins((float)p.Margins.Top, (float)p.Margins.Bottom, (float)p.Margins.Left, (float)p.Margins.Right);
            ps.fitToPage = p.PagesWide > 0 || p.PagesTall > 0 ? 1 : 0;
            if (ps.fitToPage == 1) { ps.fitToWidth = p.PagesWide; ps.fitToHeight = p.PagesTall; }
            else if (p.Scale > 0) ps.PageScaling = p.Scale / 100f;
            ps.PageOrder = p.PageOrder == XLPageOrderValues.DownThenOver ? PrintPageOrder.DownThenOver : PrintPageOrder.OverThenDown;
            ps.ShowGridLines = p.ShowGridlines;
            ps.CenterHorizontally = p.CenterHorizontally; ps.CenterVertically = p.CenterVertically;
            var footer = p.Footer.Center.GetText(XLHFOccurrence.OddPages);
            ps.oddFooter = string.IsNullOrEmpty(footer) ? null : footer;
            var area = p.PrintAreas.FirstOrDefault();
            if (area != null) ws.PrintableRange = new RangePosition(area.RangeAddress.FirstAddress.RowNumber - 1, area.RangeAddress.FirstAddress.ColumnNumber - 1, area.RowCount(), area.ColumnCount());
            if (p.FirstRowToRepeatAtTop > 0) ws.PrintTitles = new RangePosition(p.FirstRowToRepeatAtTop - 1, 0, p.LastRowToRepeatAtTop - p.FirstRowToRepeatAtTop + 1, 1);
            foreach (var r in p.RowBreaks) ws.RowPageBreaks.Add(r);
        }

        static void LoadBorder(Worksheet ws, RangePosition one, BorderPositions pos, XLBorderStyleValues v, XLColor color)
        {
            if (v == XLBorderStyleValues.None) return;
            var s = lines.Any(q => q.x == v) ? lines.First(q => q.x == v).s : v == XLBorderStyleValues.Thick ? BorderLineStyle.BoldSolid : BorderLineStyle.Solid;
            ws.SetRangeBorders(one, pos, new RangeBorderStyle(color.ColorType == XLColorType.Color ? color.Color : Color.Black, s));
        }

        // Number formats: "@" is text, a date pattern is a date, digits with an optional separator and decimals are a number.
        static void LoadFormat(Cell cell, IXLNumberFormat nf)
        {
            var f = nf.Format ?? "";
            if (string.IsNullOrEmpty(f)) f = new[] { "", "0", "0.00", "#,##0", "#,##0.00" }.ElementAtOrDefault(nf.NumberFormatId) ?? (nf.NumberFormatId == 49 ? "@" : "");
            var sec = Regex.Replace(f, @"\[[^\]]*\]|\\|""", "").Split(';');
            // A pattern outside these three kinds, such as a percent or currency pattern, leaves
            // the cell with no data format. ReoGrid reads such patterns into its matching formats.
            if (f == "@") cell.DataFormat = CellDataFormatFlag.Text;
            else if (nf.NumberFormatId >= 14 && nf.NumberFormatId <= 22 || Regex.IsMatch(sec[0], "^[dmyhs./: -]+$", RegexOptions.IgnoreCase)) cell.DataFormat = CellDataFormatFlag.DateTime;
            else if (Regex.IsMatch(sec[0], @"^[#,0]*0(\.0+)?$"))
            {
                cell.DataFormat = CellDataFormatFlag.Number;
                cell.DataFormatArgs = new NumberDataFormatter.NumberFormatArgs
                {
                    DecimalPlaces = (short)(sec[0].IndexOf('.') < 0 ? 0 : sec[0].Length - sec[0].IndexOf('.') - 1),
                    UseSeparator = sec[0].IndexOf(',') >= 0, HideZero = sec.Length > 2 && sec[2].Length == 0
                };
            }
        }
    }
}
