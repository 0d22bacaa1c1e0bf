// Stand-in for the spreadsheet library, written from the callers: positions, styles, enums, event args.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace unvell.ReoGrid
{
    public struct CellPosition
    {
        public int Row { get; set; }
        public int Col { get; set; }
        public CellPosition(int row, int col) { Row = row; Col = col; }
        internal CellPosition(string address)
        {
            int i = 0, c = 0, r = 0;
            address = address.Replace("$", "").ToUpperInvariant();
            while (i < address.Length && char.IsLetter(address[i])) c = c * 26 + address[i++] - 'A' + 1;
            if (c == 0 || !int.TryParse(address.Substring(i), out r) || r < 1) throw new ArgumentException("bad address " + address);
            Row = r - 1; Col = c - 1;
        }
        public override string ToString() => Utility.RGUtility.ToAddress(Row, Col, 1, 1, false);
    }

    public struct RangePosition
    {
        public static readonly RangePosition Empty = new RangePosition();
        public int Row { get; set; }
        public int Col { get; set; }
        public int Rows { get; set; }
        public int Cols { get; set; }
        public RangePosition(int row, int col, int rows, int cols) { Row = row; Col = col; Rows = rows; Cols = cols; }
        public int EndRow => Row + Rows - 1;
        public int EndCol => Col + Cols - 1;
        public CellPosition StartPos => new CellPosition(Row, Col);
        internal bool IsEmpty => Rows <= 0 || Cols <= 0;
        internal bool Contains(int r, int c) => r >= Row && r <= EndRow && c >= Col && c <= EndCol;
        internal bool IntersectWith(RangePosition o) => o.Row <= EndRow && o.EndRow >= Row && o.Col <= EndCol && o.EndCol >= Col;
        public static bool operator ==(RangePosition a, RangePosition b) => a.Row == b.Row && a.Col == b.Col && a.Rows == b.Rows && a.Cols == b.Cols;
        public static bool operator !=(RangePosition a, RangePosition b) => !(a == b);
        public override bool Equals(object o) => o is RangePosition r && r == this;
        public override int GetHashCode() => Row ^ (Col << 8) ^ (Rows << 16) ^ (Cols << 24);
        public override string ToString() => Utility.RGUtility.ToAddress(Row, Col, Rows, Cols, false);
    }

    [Flags]
    public enum PlainStyleFlag : long
    {
        None = 0, BackColor = 1, TextColor = 2, FontName = 4, FontSize = 8, FontStyleBold = 16, FontStyleItalic = 32,
        FontStyleUnderline = 64, FontStyleStrikethrough = 128, HorizontalAlign = 256, VerticalAlign = 512, TextWrap = 1024,
        RotationAngle = 2048, FontStyleAll = 240, FontAll = 252, AlignAll = 768, All = 4095
    }
    public enum ReoGridHorAlign { General, Left, Center, Right, DistributedIndent }
    public enum ReoGridVerAlign { General, Top, Middle, Bottom }
    public enum TextWrapMode { NoWrap, WordBreak, BreakAll }

    public class WorksheetRangeStyle
    {
        public PlainStyleFlag Flag { get; set; }
        public Color BackColor { get; set; }
        public Color TextColor { get; set; }
        public string FontName { get; set; }
        public float FontSize { get; set; }
        public bool Bold { get; set; }
        public bool Italic { get; set; }
        public bool Underline { get; set; }
        public bool Strikethrough { get; set; }
        public ReoGridHorAlign HAlign { get; set; }
        public ReoGridVerAlign VAlign { get; set; }
        public TextWrapMode TextWrapMode { get; set; }
        public float RotateAngle { get; set; }
        public WorksheetRangeStyle() { }
        internal WorksheetRangeStyle(WorksheetRangeStyle s) { if (s != null) CopyFrom(s, PlainStyleFlag.All); Flag = s?.Flag ?? 0; }
        internal static bool Same(WorksheetRangeStyle a, WorksheetRangeStyle b) => a == b || a != null && b != null && a.BackColor == b.BackColor && a.TextColor == b.TextColor
            && a.FontName == b.FontName && a.FontSize == b.FontSize && a.Bold == b.Bold && a.Italic == b.Italic && a.Underline == b.Underline
            && a.Strikethrough == b.Strikethrough && a.HAlign == b.HAlign && a.VAlign == b.VAlign && a.TextWrapMode == b.TextWrapMode && a.RotateAngle == b.RotateAngle;
        internal void CopyFrom(WorksheetRangeStyle s, PlainStyleFlag f)
        {
            if ((f & PlainStyleFlag.BackColor) != 0) BackColor = s.BackColor;
            if ((f & PlainStyleFlag.TextColor) != 0) TextColor = s.TextColor;
            if ((f & PlainStyleFlag.FontName) != 0) FontName = s.FontName;
            if ((f & PlainStyleFlag.FontSize) != 0) FontSize = s.FontSize;
            if ((f & PlainStyleFlag.FontStyleBold) != 0) Bold = s.Bold;
            if ((f & PlainStyleFlag.FontStyleItalic) != 0) Italic = s.Italic;
            if ((f & PlainStyleFlag.FontStyleUnderline) != 0) Underline = s.Underline;
            if ((f & PlainStyleFlag.FontStyleStrikethrough) != 0) Strikethrough = s.Strikethrough;
            if ((f & PlainStyleFlag.HorizontalAlign) != 0) HAlign = s.HAlign;
            if ((f & PlainStyleFlag.VerticalAlign) != 0) VAlign = s.VAlign;
            if ((f & PlainStyleFlag.TextWrap) != 0) TextWrapMode = s.TextWrapMode;
            if ((f & PlainStyleFlag.RotationAngle) != 0) RotateAngle = s.RotateAngle;
        }
    }

    [Flags]
    public enum BorderPositions { None = 0, Top = 1, Bottom = 2, Left = 4, Right = 8, InsideHorizontal = 16, InsideVertical = 32,
        TopBottom = 3, LeftRight = 12, Outside = 15, InsideAll = 48, All = 63 }
    public enum BorderLineStyle { None = 0, Solid = 1, Dotted = 2, Dashed = 3, BoldSolid = 12 }

    public class RangeBorderStyle
    {
        public Graphics.SolidColor Color { get; set; }
        public BorderLineStyle Style { get; set; }
        public RangeBorderStyle() { }
        public RangeBorderStyle(Graphics.SolidColor color, BorderLineStyle style) { Color = color; Style = style; }
        public RangeBorderStyle(System.Drawing.Color color, BorderLineStyle style) : this((Graphics.SolidColor)color, style) { }
    }

    public class RangeBorderInfoSet
    {
        public RangeBorderStyle Top, Bottom, Left, Right, InsideHorizontal, InsideVertical;
    }

    public enum RowOrColumn { Row = 1, Column = 2, Both = 3 }

    [Flags]
    public enum CellElementFlag { Data = 1, DataFormat = 2, Formula = 4, Style = 8, Border = 16, Body = 32, All = 63 }

    [Flags]
    public enum WorkbookSettings : long { None = 0, View_ShowSheetTabControl = 1, View_ShowHorScroll = 2, View_ShowVerScroll = 4, View_ShowScrolls = 6, Default = 7 }

    [Flags]
    public enum WorksheetSettings : long
    {
        None = 0, View_ShowGridLine = 1, View_ShowRowHeader = 2, View_ShowColumnHeader = 4, View_ShowHeaders = 6,
        Edit_ReadOnly = 8, Edit_AutoFormatCell = 16, Edit_DragSelectionToFillSerial = 32, Edit_DragSelectionToMoveCells = 64,
        Behavior_ScrollToFocusCell = 128, Formula_AutoUpdateReferenceCell = 256, Formula_AutoFormat = 512,
        Formula_AutoPickingCellAddress = 1024, View_ShowPageBreaks = 67108864,
        Default = View_ShowGridLine | View_ShowHeaders | Edit_AutoFormatCell | Edit_DragSelectionToFillSerial | Edit_DragSelectionToMoveCells
            | Behavior_ScrollToFocusCell | Formula_AutoUpdateReferenceCell | Formula_AutoFormat | Formula_AutoPickingCellAddress
    }

    public class PartialGrid
    {
        public int Rows { get; internal set; }
        public int Cols { get; internal set; }
        internal Cell[,] Cells;
    }
}

namespace unvell.ReoGrid.Outline
{
    public class ReoGridOutline
    {
        internal Worksheet Sheet; internal RowOrColumn Kind;
        public int Start { get; internal set; }
        public int Count { get; internal set; }
        public bool Collapsed { get; private set; }
        public void Collapse() { Collapsed = true; Apply(); }
        internal void Expand() { Collapsed = false; Apply(); }
        void Apply()
        {
            if (Kind == RowOrColumn.Row) { if (Collapsed) Sheet.HideRows(Start, Count); else Sheet.ShowRows(Start, Count); }
            else { if (Collapsed) Sheet.HideColumns(Start, Count); else Sheet.ShowColumns(Start, Count); }
        }
    }
}

namespace unvell.ReoGrid.Graphics
{
    public struct SolidColor
    {
        public byte A, R, G, B;
        public SolidColor(byte a, byte r, byte g, byte b) { A = a; R = r; G = g; B = b; }
        public static readonly SolidColor Black = new SolidColor(255, 0, 0, 0);
        public static readonly SolidColor Transparent = new SolidColor(0, 0, 0, 0);
        public static implicit operator SolidColor(System.Drawing.Color c) => new SolidColor(c.A, c.R, c.G, c.B);
        public static implicit operator System.Drawing.Color(SolidColor c) => System.Drawing.Color.FromArgb(c.A, c.R, c.G, c.B);
    }
}

namespace unvell.ReoGrid.DataFormat
{
    public enum CellDataFormatFlag { General, Number, DateTime, Percent, Currency, Text, Custom }
    public class NumberDataFormatter
    {
        public class NumberFormatArgs
        {
            public short DecimalPlaces { get; set; } = 2;
            public bool HideZero { get; set; }
            public int NegativeStyle { get; set; }
            public bool UseSeparator { get; set; }
        }
    }
}

namespace unvell.ReoGrid.Interaction
{
    public enum KeyCode { None = 0, Scroll = 145, NumLock = 144, PrintScreen = 44, ControlKey = 17, Control = 131072 }
}

namespace unvell.ReoGrid.Utility
{
    public static class RGUtility
    {
        public static string GetAlphaChar(int col)
        {
            string s = "";
            for (col++; col > 0; col = (col - 1) / 26) s = (char)('A' + (col - 1) % 26) + s;
            return s;
        }
        public static string ToAddress(int row, int col, int rows, int cols, bool absolute)
        {
            string d = absolute ? "$" : "";
            string a = d + GetAlphaChar(col) + d + (row + 1);
            return rows <= 1 && cols <= 1 ? a : a + ":" + d + GetAlphaChar(col + cols - 1) + d + (row + rows);
        }
    }
}

namespace unvell.Common
{
    public static class Toolkit
    {
        /// <summary>
        /// In this stub only Shift, Control and Alt are read, from Control.ModifierKeys, and any
        /// other key gives false, whereas the library asks Windows for the state of any virtual
        /// key.
        /// </summary>
        public static bool IsKeyDown(Win32Lib.Win32.VKey key) =>
            key == Win32Lib.Win32.VKey.VK_CONTROL ? (Control.ModifierKeys & Keys.Control) != 0
            : key == Win32Lib.Win32.VKey.VK_SHIFT ? (Control.ModifierKeys & Keys.Shift) != 0
            : key == Win32Lib.Win32.VKey.VK_MENU && (Control.ModifierKeys & Keys.Alt) != 0;
    }
}

namespace unvell.Common.Win32Lib
{
    public static class Win32
    {
        public enum VKey { VK_SHIFT = 16, VK_CONTROL = 17, VK_MENU = 18 }
    }
}

namespace unvell.ReoGrid.Events
{
    public class RowsHeightChangedEventArgs : EventArgs { public int Index { get; } public int Count { get; } public RowsHeightChangedEventArgs(int i, int n) { Index = i; Count = n; } }
    public class ColumnsWidthChangedEventArgs : EventArgs { public int Index { get; } public int Count { get; } public ColumnsWidthChangedEventArgs(int i, int n) { Index = i; Count = n; } }
    public class WorksheetColumnsEventArgs : EventArgs { public int Index { get; } public int Count { get; } public WorksheetColumnsEventArgs(int i, int n) { Index = i; Count = n; } }
    public class CellAfterEditEventArgs : EventArgs { public Cell Cell { get; } public object NewData { get; set; } public CellAfterEditEventArgs(Cell c, object d) { Cell = c; NewData = d; } }
    public class CellEditCharInputEventArgs : EventArgs { public Cell Cell { get; } public int InputChar { get; set; } public CellEditCharInputEventArgs(Cell c, int ch) { Cell = c; InputChar = ch; } }
    public class BeforeCellKeyDownEventArgs : EventArgs
    {
        public Interaction.KeyCode KeyCode { get; }
        public CellPosition CellPosition { get; }
        public bool IsCancelled { get; set; }
        public BeforeCellKeyDownEventArgs(CellPosition p, Interaction.KeyCode k) { CellPosition = p; KeyCode = k; }
    }
    public class CellMouseEventArgs : EventArgs
    {
        public CellPosition CellPosition { get; }
        public MouseButtons Buttons { get; }
        public Cell Cell { get; }
        public System.Drawing.Point Location { get; }
        public CellMouseEventArgs(Cell cell, CellPosition p, MouseButtons b, System.Drawing.Point loc) { Cell = cell; CellPosition = p; Buttons = b; Location = loc; }
    }
    public class DrawCellEventArgs : EventArgs
    {
        public int StartRow { get; } public int StartCol { get; } public int EndRow { get; } public int EndCol { get; }
        public System.Drawing.Graphics Graphics { get; }
        public DrawCellEventArgs(System.Drawing.Graphics g, int r1, int c1, int r2, int c2) { Graphics = g; StartRow = r1; StartCol = c1; EndRow = r2; EndCol = c2; }
    }
    public class RangeEventArgs : EventArgs { public RangePosition Range { get; } public RangeEventArgs(RangePosition r) { Range = r; } }
    public class WorksheetScrolledEventArgs : EventArgs
    {
        public Worksheet Worksheet { get; } public float OffsetX { get; } public float OffsetY { get; }
        public WorksheetScrolledEventArgs(Worksheet ws, float x, float y) { Worksheet = ws; OffsetX = x; OffsetY = y; }
    }
    public class WorkbookActionEventArgs : EventArgs { public WorksheetAction Action { get; } public WorkbookActionEventArgs(WorksheetAction a) { Action = a; } }
}
