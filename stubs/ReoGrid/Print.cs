// Stand-in for the spreadsheet library, written from the callers: print settings and print sessions.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using unvell.ReoGrid.Print;

namespace unvell.ReoGrid
{
    public partial class Worksheet
    {
        public PrintSettings PrintSettings { get; set; } = new PrintSettings();
        public RangePosition PrintableRange { get; set; }
        public RangePosition PrintTitles { get; set; }
        public List<int> RowPageBreaks { get; } = new List<int>();
        public List<int> ColumnPageBreaks { get; } = new List<int>();
        public int PrintPageCounts => 1;
        public void AutoSplitPage() { }
        public void ClearAllPageBreaks() { RowPageBreaks.Clear(); ColumnPageBreaks.Clear(); }
        public PrintSession CreatePrintSession(bool autoSplit = false) => new PrintSession();
        public void IteratePrintPages(Func<RangePosition, bool> iterator) { }
        public RectangleF GetPaperPrintBounds() => new RectangleF(0, 0, PrintSettings.PaperWidth * 100, PrintSettings.PaperHeight * 100);
    }

    public partial class ReoGridControl
    {
        public PrintSession CreatePrintSession() => new PrintSession();
    }
}

namespace unvell.ReoGrid.Print
{
    public enum PrintPageOrder { DownThenOver, OverThenDown }

    public struct PageMargins
    {
        public float _Top, _Bottom, _Left, _Right;
        public PageMargins(float top, float bottom, float left, float right) { _Top = Top = top; _Bottom = Bottom = bottom; _Left = Left = left; _Right = Right = right; }
        public float Top { get; set; }
        public float Bottom { get; set; }
        public float Left { get; set; }
        public float Right { get; set; }
    }

    public class PrintSettings
    {
        public float PageScaling { get; set; } = 1f;
        public PageMargins Margins { get; set; } = new PageMargins(1, 1, 1, 1);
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
        public PrintSettings Clone() => (PrintSettings)MemberwiseClone();
        public PageSettings CreateSystemPageSettings() => new PageSettings { Landscape = Landscape };
        public void ApplySystemPageSettings(PageSettings ps) { Landscape = ps.Landscape; }
    }

    public class PrintSession : IDisposable
    {
        public PrintDocument PrintDocument { get; } = new PrintDocument();
        public void Print() => PrintDocument.Print();
        public void Dispose() => PrintDocument.Dispose();
    }
}

namespace unvell.ReoGrid.LangRes
{
    public static class LangResource
    {
        public static string Inch => "inch";
    }
}
