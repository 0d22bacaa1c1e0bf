// Stand-in for the spreadsheet library, written from the callers: the worksheet model.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using unvell.ReoGrid.CellTypes;
using unvell.ReoGrid.DataFormat;
using unvell.ReoGrid.Events;
using unvell.ReoGrid.Outline;

namespace unvell.ReoGrid
{
    public partial class Worksheet : IDisposable
    {
        public static WorksheetRangeStyle DefaultStyle = new WorksheetRangeStyle
        {
            Flag = PlainStyleFlag.All, BackColor = Color.Empty, TextColor = Color.Black, FontName = "Arial", FontSize = 10f,
            HAlign = ReoGridHorAlign.General, VAlign = ReoGridVerAlign.Middle
        };

        internal Dictionary<long, Cell> cells = new Dictionary<long, Cell>();
        internal Dictionary<long, RangeBorderStyle> hBorders = new Dictionary<long, RangeBorderStyle>(), vBorders = new Dictionary<long, RangeBorderStyle>();
        internal List<RangePosition> merges = new List<RangePosition>();
        internal List<ReoGridOutline> outlines = new List<ReoGridOutline>();
        readonly List<RowHeader> rows = new List<RowHeader>();
        readonly List<ColumnHeader> cols = new List<ColumnHeader>();
        internal WorksheetSettings settings = WorksheetSettings.Default;
        RangePosition selection = new RangePosition(0, 0, 1, 1);
        CellPosition focus;
        string name, controlSource;
        internal ReoGridControl Control;

        public Worksheet(string name, int rows = 200, int cols = 100) { this.name = name; RowCount = rows; ColumnCount = cols; }
        static long Key(int r, int c) => ((long)r << 32) | (uint)c;

        public event EventHandler<RowsHeightChangedEventArgs> RowsHeightChanged;
        public event EventHandler<ColumnsWidthChangedEventArgs> ColumnsWidthChanged;
        public event EventHandler<WorksheetColumnsEventArgs> AutoFitedColumnWidth;
        public event EventHandler<CellAfterEditEventArgs> AfterCellEdit;
        public event EventHandler<CellEditCharInputEventArgs> CellEditCharInputed;
        public event EventHandler<BeforeCellKeyDownEventArgs> BeforeCellKeyDown;
        public event EventHandler<CellMouseEventArgs> CellMouseDown;
        public event EventHandler<CellMouseEventArgs> CellMouseUp;
        public event EventHandler<DrawCellEventArgs> DrawCell;
        public event EventHandler<RangeEventArgs> SelectionRangeChanged;
        public event EventHandler ControlSourceChanged;

        // Hook for formulas: called after a cell's data was set by any path.
        partial void OnCellDataChanged(Cell cell);

        internal void RaiseAfterCellEdit(CellAfterEditEventArgs e) => AfterCellEdit?.Invoke(this, e);
        internal void RaiseCharInput(CellEditCharInputEventArgs e) => CellEditCharInputed?.Invoke(this, e);
        internal void RaiseBeforeKeyDown(BeforeCellKeyDownEventArgs e) => BeforeCellKeyDown?.Invoke(this, e);
        internal void RaiseMouseDown(CellMouseEventArgs e) => CellMouseDown?.Invoke(this, e);
        internal void RaiseMouseUp(CellMouseEventArgs e) => CellMouseUp?.Invoke(this, e);
        internal void RaiseDrawCell(DrawCellEventArgs e) => DrawCell?.Invoke(this, e);
        internal void OnRowsHeightChanged(int i, int n) { RowsHeightChanged?.Invoke(this, new RowsHeightChangedEventArgs(i, n)); Invalidate(); }
        internal void OnColumnsWidthChanged(int i, int n) { ColumnsWidthChanged?.Invoke(this, new ColumnsWidthChangedEventArgs(i, n)); Invalidate(); }
        internal void Invalidate() => Control?.Invalidate();

        public string Name { get => name; set { name = value; Invalidate(); } }
        public bool FirstActivate { get; set; } = true;
        public string ControlSource { get => controlSource; set { if (controlSource != value) { controlSource = value; ControlSourceChanged?.Invoke(this, EventArgs.Empty); } } }
        public int RowHeaderWidth { get; set; } = 40;
        public List<RowHeader> RowHeaders => rows;
        public List<ColumnHeader> ColumnHeaders => cols;

        public int RowCount
        {
            get => rows.Count;
            set { while (rows.Count < value) rows.Add(new RowHeader { Sheet = this }); if (value < rows.Count) DeleteRows(value, rows.Count - value); Invalidate(); }
        }
        public int ColumnCount
        {
            get => cols.Count;
            set { while (cols.Count < value) cols.Add(new ColumnHeader { Sheet = this }); if (value < cols.Count) DeleteColumns(value, cols.Count - value); Invalidate(); }
        }
        public int MaxContentRow => cells.Values.Where(HasContent).Select(c => c.Row).DefaultIfEmpty(0).Max();
        public int MaxContentCol => cells.Values.Where(HasContent).Select(c => c.Column).DefaultIfEmpty(0).Max();
        static bool HasContent(Cell c) => c.data != null || c.body != null;

        public int VRSRow => Control?.VisibleRange(this).Row ?? 0;
        public int VRSCol => Control?.VisibleRange(this).Col ?? 0;
        public int VRERow => Control?.VisibleRange(this).EndRow ?? 0;
        public int VRECol => Control?.VisibleRange(this).EndCol ?? 0;

        public object this[int row, int col] { get => GetCellData(row, col); set => SetCellData(row, col, value); }

        internal Cell GetCell(int r, int c) => cells.TryGetValue(Key(r, c), out var x) ? x : null;
        internal Cell GetCell(CellPosition p) => GetCell(p.Row, p.Col);
        internal Cell Make(int row, int col) => CreateAndGetCell(row, col) ?? throw new ArgumentOutOfRangeException("row/col", $"{row},{col}");
        public Cell CreateAndGetCell(int row, int col)
        {
            if (row < 0 || col < 0 || row >= RowCount || col >= ColumnCount) return null;
            var k = Key(row, col);
            if (!cells.TryGetValue(k, out var c)) cells[k] = c = new Cell(this, row, col);
            return c;
        }
        public Cell CreateAndGetCell(CellPosition pos) => CreateAndGetCell(pos.Row, pos.Col);
        public Cell CreateAndGetCell(string address) => CreateAndGetCell(new CellPosition(address));

        public void SetCellData(int row, int col, object data)
        {
            if (data is object[,] a)
            {
                for (int r = 0; r <= a.GetUpperBound(0); r++)
                    for (int c = 0; c <= a.GetUpperBound(1); c++) SetCellData(row + r, col + c, a[r, c]);
                return;
            }
            if (data is object[] l) { for (int c = 0; c < l.Length; c++) SetCellData(row, col + c, l[c]); return; }
            var cell = Make(row, col);
            if (data is CellBody b) { cell.Body = b; return; }
            cell.data = data;
            OnCellDataChanged(cell);
            Invalidate();
        }
        internal void SetCellData(CellPosition pos, object data) => SetCellData(pos.Row, pos.Col, data);
        public object GetCellData(int row, int col) => GetCell(row, col)?.data;

        // All display text goes through here.
        public string GetCellText(int row, int col)
        {
            var c = GetCell(row, col);
            return c == null ? "" : FormatData(c.data, c.DataFormat, c.DataFormatArgs);
        }

        /// <summary>
        /// In this stub only the Number and DateTime flags change the text, and a DateTime cell
        /// always gets the short-date pattern whatever args holds; in ReoGrid the Percent and
        /// Currency flags also have their own formatters, and the date pattern comes from the
        /// DateTime format arguments.
        /// </summary>
        internal static string FormatData(object d, CellDataFormatFlag f, object args)
        {
            if (d == null) return "";
            if (f == CellDataFormatFlag.Number && TryNumber(d, out double v))
            {
                var a = args as NumberDataFormatter.NumberFormatArgs ?? new NumberDataFormatter.NumberFormatArgs();
                if (a.HideZero && v == 0) return "";
                return Math.Abs(v).ToString((a.UseSeparator ? "#,##0" : "0") + (a.DecimalPlaces > 0 ? "." + new string('0', a.DecimalPlaces) : ""))
                    is var s && v < 0 && Math.Round(v, a.DecimalPlaces) != 0 ? "-" + s : s;
            }
            if (f == CellDataFormatFlag.DateTime)
            {
                if (d is DateTime dt) return dt.ToString("d");
                if (d is string ds && DateTime.TryParse(ds, out dt)) return dt.ToString("d");
                if (TryNumber(d, out double od)) return DateTime.FromOADate(od).ToString("d");
            }
            if (d is double dd) return dd.ToString("G15");
            if (d is float fd) return fd.ToString("G7");
            if (d is DateTime dtt) return dtt.ToString();
            return Convert.ToString(d);
        }
        internal static bool TryNumber(object d, out double v)
        {
            v = 0;
            if (d is string s) return double.TryParse(s, NumberStyles.Any, CultureInfo.CurrentCulture, out v) || double.TryParse(s, NumberStyles.Any, CultureInfo.InvariantCulture, out v);
            if (d is IConvertible && !(d is bool) && !(d is DateTime) && !(d is char)) { v = Convert.ToDouble(d); return true; }
            return false;
        }

        internal RangePosition FixRange(RangePosition r)
        {
            int row = Math.Max(0, r.Row), col = Math.Max(0, r.Col);
            int rs = r.Rows < 0 ? RowCount - row : Math.Min(r.Rows, RowCount - row), cs = r.Cols < 0 ? ColumnCount - col : Math.Min(r.Cols, ColumnCount - col);
            return new RangePosition(row, col, Math.Max(rs, 0), Math.Max(cs, 0));
        }
        internal IEnumerable<CellPosition> Positions(RangePosition r)
        {
            r = FixRange(r);
            for (int i = r.Row; i <= r.EndRow; i++) for (int j = r.Col; j <= r.EndCol; j++) yield return new CellPosition(i, j);
        }

        public void DeleteRangeData(RangePosition range)
        {
            foreach (var p in Positions(range)) { var c = GetCell(p.Row, p.Col); if (c != null && c.data != null) { c.data = null; OnCellDataChanged(c); } }
            Invalidate();
        }
        public void ClearRangeContent(RangePosition range, CellElementFlag flags, bool checkReadonly = true)
        {
            foreach (var p in Positions(range))
            {
                var c = GetCell(p.Row, p.Col);
                if (c == null || (checkReadonly && c.IsReadOnly)) continue;
                if ((flags & CellElementFlag.Data) != 0 && c.data != null) { c.data = null; OnCellDataChanged(c); }
                if ((flags & CellElementFlag.Style) != 0) c.style = null;
                if ((flags & CellElementFlag.DataFormat) != 0) { c.DataFormat = CellDataFormatFlag.General; c.DataFormatArgs = null; }
                if ((flags & CellElementFlag.Body) != 0) c.body = null;
            }
            if ((flags & CellElementFlag.Border) != 0) SetRangeBorders(range, BorderPositions.All, null);
            Invalidate();
        }

        public WorksheetRangeStyle GetCellStyles(CellPosition pos)
        {
            var c = GetCell(pos.Row, pos.Col);
            var s = new WorksheetRangeStyle(c?.style ?? DefaultStyle) { Flag = PlainStyleFlag.All };
            return s;
        }
        public WorksheetRangeStyle GetCellStyles(int row, int col) => GetCellStyles(new CellPosition(row, col));
        public WorksheetRangeStyle GetRangeStyles(RangePosition range) => GetCellStyles(FixRange(range).StartPos);
        public void SetRangeStyles(RangePosition range, WorksheetRangeStyle style)
        {
            foreach (var p in Positions(range))
            {
                var c = Make(p.Row, p.Col);
                if (c.style == null) c.style = new WorksheetRangeStyle(DefaultStyle);
                c.style.CopyFrom(style, style.Flag);
            }
            Invalidate();
        }
        public void SetRangeStyles(int row, int col, int rows, int cols, WorksheetRangeStyle style) => SetRangeStyles(new RangePosition(row, col, rows, cols), style);

        // Borders: hBorders[(r, c)] is the line above cell (r, c); vBorders[(r, c)] the line left of it.
        public void SetRangeBorders(RangePosition range, BorderPositions pos, RangeBorderStyle style)
        {
            var r = FixRange(range);
            if (style != null && style.Style == BorderLineStyle.None) style = null;
            void H(int row, int col) { if (style == null) hBorders.Remove(Key(row, col)); else hBorders[Key(row, col)] = style; }
            void V(int row, int col) { if (style == null) vBorders.Remove(Key(row, col)); else vBorders[Key(row, col)] = style; }
            for (int c = r.Col; c <= r.EndCol; c++)
            {
                if ((pos & BorderPositions.Top) != 0) H(r.Row, c);
                if ((pos & BorderPositions.Bottom) != 0) H(r.EndRow + 1, c);
                if ((pos & BorderPositions.InsideHorizontal) != 0) for (int i = r.Row + 1; i <= r.EndRow; i++) H(i, c);
            }
            for (int i = r.Row; i <= r.EndRow; i++)
            {
                if ((pos & BorderPositions.Left) != 0) V(i, r.Col);
                if ((pos & BorderPositions.Right) != 0) V(i, r.EndCol + 1);
                if ((pos & BorderPositions.InsideVertical) != 0) for (int c = r.Col + 1; c <= r.EndCol; c++) V(i, c);
            }
            Invalidate();
        }
        public void SetRangeBordersEx(RangePosition range, BorderPositions pos, RangeBorderStyle style) => SetRangeBorders(range, pos, style);
        public RangeBorderInfoSet GetRangeBorders(RangePosition range, BorderPositions pos = BorderPositions.All, bool onlyCellsOwn = true)
        {
            var r = FixRange(range);
            RangeBorderStyle G(Dictionary<long, RangeBorderStyle> d, int row, int col) => d.TryGetValue(Key(row, col), out var s) ? s : null;
            return new RangeBorderInfoSet
            {
                Top = G(hBorders, r.Row, r.Col), Bottom = G(hBorders, r.EndRow + 1, r.Col), Left = G(vBorders, r.Row, r.Col), Right = G(vBorders, r.Row, r.EndCol + 1),
                InsideHorizontal = r.Rows > 1 ? G(hBorders, r.Row + 1, r.Col) : null, InsideVertical = r.Cols > 1 ? G(vBorders, r.Row, r.Col + 1) : null
            };
        }
        internal RangeBorderStyle HBorder(int r, int c) => hBorders.TryGetValue(Key(r, c), out var s) ? s : null;
        internal RangeBorderStyle VBorder(int r, int c) => vBorders.TryGetValue(Key(r, c), out var s) ? s : null;

        public CellDataFormatFlag GetCellDataFormat(CellPosition pos, out object args)
        {
            var c = GetCell(pos.Row, pos.Col);
            args = c?.DataFormatArgs;
            return c?.DataFormat ?? CellDataFormatFlag.General;
        }
        public void SetRangeDataFormat(RangePosition range, CellDataFormatFlag flag, object args)
        {
            foreach (var p in Positions(range)) { var c = Make(p.Row, p.Col); c.DataFormat = flag; c.DataFormatArgs = args; }
            Invalidate();
        }

        public void SetSettings(WorksheetSettings s, bool on) { settings = on ? settings | s : settings & ~s; Invalidate(); }
        public bool HasSettings(WorksheetSettings s) => (settings & s) == s;
        public void EnableSettings(WorksheetSettings s) => SetSettings(s, true);

        public bool IsRowVisible(int row) => row >= 0 && row < rows.Count && !rows[row].hidden;
        public bool IsColumnVisible(int col) => col >= 0 && col < cols.Count && !cols[col].hidden;
        public void HideRows(int row, int count) => RowsVisible(row, count, true);
        public void ShowRows(int row, int count) => RowsVisible(row, count, false);
        void RowsVisible(int row, int count, bool hide)
        {
            for (int i = row; i < row + count && i < rows.Count; i++) rows[i].hidden = hide;
            OnRowsHeightChanged(row, count);
        }
        public void HideColumns(int col, int count) => ColsVisible(col, count, true);
        public void ShowColumns(int col, int count) => ColsVisible(col, count, false);
        void ColsVisible(int col, int count, bool hide)
        {
            for (int i = col; i < col + count && i < cols.Count; i++) cols[i].hidden = hide;
            OnColumnsWidthChanged(col, count);
        }

        public void SetColumnsWidth(int col, int count, Func<int, ushort> width)
        {
            for (int i = col; i < col + count && i < cols.Count; i++) cols[i].width = width(i);
            OnColumnsWidthChanged(col, count);
        }
        public void SetRowsHeight(int row, int count, Func<int, ushort> height, bool updateMaxOffset)
        {
            for (int i = row; i < row + count && i < rows.Count; i++) rows[i].height = height(i);
            OnRowsHeightChanged(row, count);
        }

        internal Font CellFont(WorksheetRangeStyle s)
        {
            var fs = (s.Bold ? FontStyle.Bold : 0) | (s.Italic ? FontStyle.Italic : 0) | (s.Underline ? FontStyle.Underline : 0) | (s.Strikethrough ? FontStyle.Strikeout : 0);
            return new Font(string.IsNullOrEmpty(s.FontName) ? DefaultStyle.FontName : s.FontName, s.FontSize > 0 ? s.FontSize : DefaultStyle.FontSize, fs);
        }
        Size MeasureCell(Cell c, int maxWidth)
        {
            var s = c.Style;
            using (var f = CellFont(s))
            {
                var t = GetCellText(c.Row, c.Column);
                var flags = TextFormatFlags.NoPadding | (s.TextWrapMode != TextWrapMode.NoWrap && maxWidth > 0 ? TextFormatFlags.WordBreak : 0);
                return TextRenderer.MeasureText(t.Length == 0 ? " " : t, f, new Size(maxWidth > 0 ? maxWidth : int.MaxValue, int.MaxValue), flags);
            }
        }
        public bool AutoFitRowHeight(int row, bool byAction = false)
        {
            int h = 0;
            foreach (var c in cells.Values) if (c.Row == row && HasContent(c)) h = Math.Max(h, MeasureCell(c, cols[c.Column].width).Height + 4);
            if (h == 0) return false;
            rows[row].height = (ushort)h;
            OnRowsHeightChanged(row, 1);
            return true;
        }
        public bool AutoFitColumnWidth(int col, bool byAction = false, bool onlyBigSide = false, int startRow = -1, int endRow = -1)
        {
            int w = 0;
            foreach (var c in cells.Values)
                if (c.Column == col && HasContent(c) && (startRow < 0 || c.Row >= startRow) && (endRow < 0 || c.Row <= endRow) && GetMerge(c.Row, c.Column) == null)
                    w = Math.Max(w, MeasureCell(c, 0).Width + 6);
            if (w == 0 || (onlyBigSide && w <= cols[col].width)) return false;
            cols[col].width = (ushort)Math.Min(w, ushort.MaxValue);
            OnColumnsWidthChanged(col, 1);
            AutoFitedColumnWidth?.Invoke(this, new WorksheetColumnsEventArgs(col, 1));
            return true;
        }

        public ReoGridOutline AddOutline(RowOrColumn kind, int start, int count)
        {
            var o = new ReoGridOutline { Sheet = this, Kind = kind, Start = start, Count = count };
            outlines.Add(o);
            Invalidate();
            return o;
        }
        public void UngroupAllRows() => Ungroup(RowOrColumn.Row);
        public void UngroupAllColumns() => Ungroup(RowOrColumn.Column);
        void Ungroup(RowOrColumn k)
        {
            foreach (var o in outlines.Where(o => o.Kind == k).ToList()) { if (o.Collapsed) o.Expand(); outlines.Remove(o); }
            Invalidate();
        }

        internal RangePosition? GetMerge(int r, int c)
        {
            foreach (var m in merges) if (m.Contains(r, c)) return m;
            return null;
        }
        public void MergeRange(RangePosition range)
        {
            var r = FixRange(range);
            if (r.Rows * r.Cols <= 1) return;
            merges.RemoveAll(m => m.IntersectWith(r));
            merges.Add(r);
            Invalidate();
        }
        public void MergeRange(int row, int col, int rows, int cols) => MergeRange(new RangePosition(row, col, rows, cols));
        public void UnmergeRange(RangePosition range) { var r = FixRange(range); merges.RemoveAll(m => m.IntersectWith(r)); Invalidate(); }
        public void UnmergeRange(int row, int col, int rows, int cols) => UnmergeRange(new RangePosition(row, col, rows, cols));

        public CellPosition FreezePos { get; private set; }
        public void FreezeToCell(int row, int col) { FreezePos = new CellPosition(Math.Max(row, 0), Math.Max(col, 0)); Invalidate(); }

        public RangePosition SelectionRange
        {
            get => selection;
            set
            {
                var r = FixRange(value);
                if (r.IsEmpty) return;
                foreach (var m in merges) if (m.IntersectWith(r)) r = Union(r, m);
                focus = r.StartPos;
                if (r == selection) return;
                selection = r;
                Invalidate();
                SelectionRangeChanged?.Invoke(this, new RangeEventArgs(r));
            }
        }
        static RangePosition Union(RangePosition a, RangePosition b)
        {
            int r = Math.Min(a.Row, b.Row), c = Math.Min(a.Col, b.Col);
            return new RangePosition(r, c, Math.Max(a.EndRow, b.EndRow) - r + 1, Math.Max(a.EndCol, b.EndCol) - c + 1);
        }
        public CellPosition FocusPos
        {
            get => focus;
            set
            {
                value = new CellPosition(Math.Max(0, Math.Min(value.Row, RowCount - 1)), Math.Max(0, Math.Min(value.Col, ColumnCount - 1)));
                if (!selection.Contains(value.Row, value.Col)) SelectionRange = new RangePosition(value.Row, value.Col, 1, 1);
                focus = value;
                Invalidate();
            }
        }

        public void ScrollToCell(int row, int col) => Control?.ScrollToCell(this, row, col);
        public void ScrollToCell(CellPosition pos) => ScrollToCell(pos.Row, pos.Col);
        public void ScrollToRange(RangePosition range) => ScrollToCell(range.Row, range.Col);

        // Row and column insertion/removal: shift cells, borders, merges.
        static Dictionary<long, T> Shift<T>(Dictionary<long, T> d, Func<int, int, (int, int)?> f, Action<T, int, int> moved = null)
        {
            var n = new Dictionary<long, T>();
            foreach (var kv in d)
            {
                var p = f((int)(kv.Key >> 32), (int)(uint)kv.Key);
                if (p == null) continue;
                n[Key(p.Value.Item1, p.Value.Item2)] = kv.Value;
                moved?.Invoke(kv.Value, p.Value.Item1, p.Value.Item2);
            }
            return n;
        }
        void ShiftAll(Func<int, int, (int, int)?> f, Func<RangePosition, RangePosition?> fm)
        {
            cells = Shift(cells, f, (c, r, col) => { c.Row = r; c.Column = col; });
            hBorders = Shift(hBorders, f); vBorders = Shift(vBorders, f);
            merges = merges.Select(fm).Where(m => m != null && m.Value.Rows * m.Value.Cols > 1).Select(m => m.Value).ToList();
            Invalidate();
        }
        public void InsertRows(int row, int count)
        {
            for (int i = 0; i < count; i++) rows.Insert(Math.Min(row, rows.Count), new RowHeader { Sheet = this });
            ShiftAll((r, c) => (r >= row ? r + count : r, c), m => m.Row >= row ? new RangePosition(m.Row + count, m.Col, m.Rows, m.Cols)
                : m.EndRow >= row ? new RangePosition(m.Row, m.Col, m.Rows + count, m.Cols) : m);
        }
        public void DeleteRows(int row, int count)
        {
            count = Math.Min(count, rows.Count - row);
            if (count <= 0) return;
            rows.RemoveRange(row, count);
            ShiftAll((r, c) => r >= row + count ? (r - count, c) : r >= row ? ((int, int)?)null : (r, c), m => Cut(m.Row, m.Rows, row, count) is var x && x == null ? null
                : (RangePosition?)new RangePosition(x.Value.Item1, m.Col, x.Value.Item2, m.Cols));
            selection = FixRange(selection); if (selection.IsEmpty) selection = new RangePosition(0, 0, 1, 1);
        }
        internal void InsertColumns(int col, int count)
        {
            for (int i = 0; i < count; i++) cols.Insert(Math.Min(col, cols.Count), new ColumnHeader { Sheet = this });
            ShiftAll((r, c) => (r, c >= col ? c + count : c), m => m.Col >= col ? new RangePosition(m.Row, m.Col + count, m.Rows, m.Cols)
                : m.EndCol >= col ? new RangePosition(m.Row, m.Col, m.Rows, m.Cols + count) : m);
        }
        internal void DeleteColumns(int col, int count)
        {
            count = Math.Min(count, cols.Count - col);
            if (count <= 0) return;
            cols.RemoveRange(col, count);
            ShiftAll((r, c) => c >= col + count ? (r, c - count) : c >= col ? ((int, int)?)null : (r, c), m => Cut(m.Col, m.Cols, col, count) is var x && x == null ? null
                : (RangePosition?)new RangePosition(m.Row, x.Value.Item1, m.Rows, x.Value.Item2));
            selection = FixRange(selection); if (selection.IsEmpty) selection = new RangePosition(0, 0, 1, 1);
        }
        static (int, int)? Cut(int start, int len, int at, int count)
        {
            int end = start + len, cutEnd = at + count;
            int ns = start < at ? start : Math.Max(at, start - count), ne = end <= at ? end : end <= cutEnd ? at : end - count;
            return ne - ns > 0 ? (ns, ne - ns) : ((int, int)?)null;
        }

        // Partial grids and the clipboard.
        public PartialGrid GetPartialGrid(RangePosition range)
        {
            var r = FixRange(range);
            var g = new PartialGrid { Rows = r.Rows, Cols = r.Cols, Cells = new Cell[r.Rows, r.Cols] };
            for (int i = 0; i < r.Rows; i++) for (int j = 0; j < r.Cols; j++) g.Cells[i, j] = GetCell(r.Row + i, r.Col + j)?.Clone(null, i, j);
            return g;
        }
        public void SetPartialGrid(RangePosition range, PartialGrid grid)
        {
            if (grid == null) return;
            var r = FixRange(new RangePosition(range.Row, range.Col, Math.Max(range.Rows, grid.Rows), Math.Max(range.Cols, grid.Cols)));
            for (int i = 0; i < r.Rows; i++)
                for (int j = 0; j < r.Cols; j++)
                {
                    var src = grid.Cells[i % grid.Rows, j % grid.Cols];
                    int row = r.Row + i, col = r.Col + j;
                    if (src == null) { cells.Remove(Key(row, col)); continue; }
                    var c = cells[Key(row, col)] = src.Clone(this, row, col);
                    OnCellDataChanged(c);
                }
            Invalidate();
        }
        internal static PartialGrid clip;
        public void Copy()
        {
            clip = GetPartialGrid(selection);
            var sb = new StringBuilder();
            for (int i = selection.Row; i <= selection.EndRow; i++)
                sb.Append(string.Join("\t", Enumerable.Range(selection.Col, selection.Cols).Select(c => GetCellText(i, c)))).Append("\r\n");
            try { Clipboard.SetText(sb.ToString()); } catch (Exception) { }
        }
        public void Cut()
        {
            Copy();
            foreach (var p in Positions(selection)) { var c = GetCell(p.Row, p.Col); if (c != null) { cells.Remove(Key(p.Row, p.Col)); c.data = null; OnCellDataChanged(c); } }
            Invalidate();
        }
        public void Paste()
        {
            if (HasSettings(WorksheetSettings.Edit_ReadOnly) || clip == null) return;
            SetPartialGrid(new RangePosition(selection.Row, selection.Col, clip.Rows, clip.Cols), clip);
            SelectionRange = new RangePosition(selection.Row, selection.Col, clip.Rows, clip.Cols);
        }

        // Sheet copies for the undo stack; Revert sets back only what differs between two copies.
        internal class State
        {
            public Dictionary<long, Cell> Cells; public Dictionary<long, RangeBorderStyle> H, V; public List<RangePosition> Merges;
            public List<RowHeader> Rows; public List<ColumnHeader> Cols;
        }
        internal State Snapshot() => new State
        {
            Cells = cells.ToDictionary(k => k.Key, k => k.Value.Clone(this, k.Value.Row, k.Value.Column)), H = new Dictionary<long, RangeBorderStyle>(hBorders),
            V = new Dictionary<long, RangeBorderStyle>(vBorders), Merges = merges.ToList(), Rows = rows.Select(h => h.Copy()).ToList(), Cols = cols.Select(h => h.Copy()).ToList()
        };
        internal void Revert(State now, State to)
        {
            foreach (var k in now.Cells.Keys.Union(to.Cells.Keys).ToList())
            {
                now.Cells.TryGetValue(k, out var a); to.Cells.TryGetValue(k, out var b);
                if (Cell.Same(a, b)) continue;
                if (b == null) cells.Remove(k); else cells[k] = b.Clone(this, b.Row, b.Column);
                if (a != null || b != null) OnCellDataChanged(b == null ? new Cell(this, a.Row, a.Column) : cells[k]);
            }
            void Borders(Dictionary<long, RangeBorderStyle> cur, Dictionary<long, RangeBorderStyle> x, Dictionary<long, RangeBorderStyle> y)
            {
                foreach (var k in x.Keys.Union(y.Keys).ToList())
                {
                    x.TryGetValue(k, out var p); y.TryGetValue(k, out var q);
                    if (p != q) { if (q == null) cur.Remove(k); else cur[k] = q; }
                }
            }
            Borders(hBorders, now.H, to.H); Borders(vBorders, now.V, to.V);
            if (!now.Merges.SequenceEqual(to.Merges)) merges = to.Merges.ToList();
            if (now.Rows.Count != to.Rows.Count) { rows.Clear(); rows.AddRange(to.Rows.Select(h => h.Copy())); }
            else for (int i = 0; i < to.Rows.Count && i < rows.Count; i++) if (!now.Rows[i].Same(to.Rows[i])) rows[i] = to.Rows[i].Copy();
            if (now.Cols.Count != to.Cols.Count) { cols.Clear(); cols.AddRange(to.Cols.Select(h => h.Copy())); }
            else for (int i = 0; i < to.Cols.Count && i < cols.Count; i++) if (!now.Cols[i].Same(to.Cols[i])) cols[i] = to.Cols[i].Copy();
            selection = FixRange(selection); if (selection.IsEmpty) selection = new RangePosition(0, 0, 1, 1);
            Invalidate();
        }

        public void Dispose() { cells.Clear(); Control = null; }
    }
}
