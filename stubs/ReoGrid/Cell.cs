// Stand-in for the spreadsheet library, written from the callers: cells and row/column headers.
using System;
using unvell.ReoGrid.CellTypes;
using unvell.ReoGrid.DataFormat;

namespace unvell.ReoGrid
{
    public partial class Cell
    {
        internal object data;
        internal WorksheetRangeStyle style;
        internal CellBody body;
        internal CellDataFormatFlag DataFormat;
        internal object DataFormatArgs;
        internal Cell(Worksheet ws, int row, int col) { Worksheet = ws; Row = row; Column = col; }
        public Worksheet Worksheet { get; internal set; }
        public int Row { get; internal set; }
        public int Column { get; internal set; }
        internal CellPosition Position => new CellPosition(Row, Column);
        public object Data { get => data; set => Worksheet.SetCellData(Row, Column, value); }
        public CellBody Body
        {
            get => body;
            set { body = value; if (value != null) value.Cell = this; Worksheet.Invalidate(); }
        }
        public WorksheetRangeStyle Style => style ?? (style = Worksheet.GetCellStyles(Position));
        public bool IsReadOnly { get; set; }
        public bool IsVisible => Worksheet.IsRowVisible(Row) && Worksheet.IsColumnVisible(Column);
        public bool IsMergedCell { get { var m = Worksheet.GetMerge(Row, Column); return m != null && m.Value.Row == Row && m.Value.Col == Column; } }
        public CellPosition GetMergetStartPos() { var m = Worksheet.GetMerge(Row, Column); return m == null ? Position : m.Value.StartPos; }
        public float Left => Worksheet.ColumnHeaders[Column].Left;
        public float Top => Worksheet.RowHeaders[Row].Top;
        public float Width { get { var m = Worksheet.GetMerge(Row, Column); return m == null ? Worksheet.ColumnHeaders[Column].Width : Worksheet.ColumnHeaders[m.Value.EndCol].Right - Left; } }
        public float Height { get { var m = Worksheet.GetMerge(Row, Column); return m == null ? Worksheet.RowHeaders[Row].Height : Worksheet.RowHeaders[m.Value.EndRow].Bottom - Top; } }
        public string SfFormula { get; set; }
        public bool _hasSfFormula;
        public int _FMD, _sfLen, _sfDec, _sfRecNo;
        public string _sfType;
        internal static bool Same(Cell a, Cell b) => a == null || b == null ? (a ?? b).Blank
            : Equals(a.data, b.data) && a.body == b.body && a.DataFormat == b.DataFormat && a.DataFormatArgs == b.DataFormatArgs && a.IsReadOnly == b.IsReadOnly
              && a.Formula == b.Formula && a.SfFormula == b.SfFormula && WorksheetRangeStyle.Same(a.style, b.style);
        bool Blank => data == null && body == null && style == null && DataFormatArgs == null && string.IsNullOrEmpty(Formula);
        internal Cell Clone(Worksheet ws, int r, int c)
        {
            var n = (Cell)MemberwiseClone();
            n.Worksheet = ws; n.Row = r; n.Column = c;
            if (style != null) n.style = new WorksheetRangeStyle(style);
            return n;
        }
    }

    public class RowHeader
    {
        internal Worksheet Sheet; internal bool hidden; internal ushort height = 20;
        public int Row => Sheet.RowHeaders.IndexOf(this);
        internal RowHeader Copy() => (RowHeader)MemberwiseClone();
        internal bool Same(RowHeader o) => height == o.height && hidden == o.hidden && Equals(Tag, o.Tag) && Text == o.Text && IsAutoHeight == o.IsAutoHeight;
        public object Tag { get; set; }
        public string Text { get; set; }
        public bool IsAutoHeight { get; set; } = true;
        public bool IsVisible => !hidden;
        public ushort Height { get => height; set { if (height != value) { height = value; Sheet.OnRowsHeightChanged(Row, 1); } } }
        public int Top { get { int t = 0; foreach (var h in Sheet.RowHeaders) { if (h == this) break; if (!h.hidden) t += h.height; } return t; } }
        public int Bottom => Top + (hidden ? 0 : height);
    }

    public class ColumnHeader
    {
        internal Worksheet Sheet; internal bool hidden; internal ushort width = 70;
        public int Index => Sheet.ColumnHeaders.IndexOf(this);
        internal ColumnHeader Copy() => (ColumnHeader)MemberwiseClone();
        internal bool Same(ColumnHeader o) => width == o.width && hidden == o.hidden && Equals(Tag, o.Tag) && Text == o.Text && ControlSource == o.ControlSource && IsAutoWidth == o.IsAutoWidth;
        public object Tag { get; set; }
        public string Text { get; set; }
        public string ControlSource { get; set; }
        public bool IsAutoWidth { get; set; } = true;
        public bool IsVisible => !hidden;
        public ushort Width { get => width; set { if (width != value) { width = value; Sheet.OnColumnsWidthChanged(Index, 1); } } }
        public int Left { get { int t = 0; foreach (var h in Sheet.ColumnHeaders) { if (h == this) break; if (!h.hidden) t += h.width; } return t; } }
        public int Right => Left + (hidden ? 0 : width);
    }
}
