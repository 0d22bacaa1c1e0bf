// Stand-in for the spreadsheet library, written from the callers: undoable actions.
using unvell.ReoGrid.DataFormat;

namespace unvell.ReoGrid
{
    // An action changes the worksheet in Do(); the control keeps a copy of the sheet from before it for Undo.
    public abstract class WorksheetAction
    {
        public Worksheet Worksheet { get; internal set; }
        internal Worksheet.State Before, After;
        /// <summary>
        /// ReoGrid's actions also carry their own Undo. Here an action has only Do, and undo and
        /// redo instead restore the whole-sheet states the control records in Before and After
        /// around it.
        /// </summary>
        public abstract void Do();
    }
}

namespace unvell.ReoGrid.Actions
{
    public class InsertRowsAction : WorksheetAction
    {
        public int Row { get; } public int Count { get; }
        public InsertRowsAction(int row, int count) { Row = row; Count = count; }
        public override void Do() => Worksheet.InsertRows(Row, Count);
    }
    public class RemoveRowsAction : WorksheetAction
    {
        public int Row { get; } public int Count { get; }
        public RemoveRowsAction(int row, int count) { Row = row; Count = count; }
        public override void Do() => Worksheet.DeleteRows(Row, Count);
    }
    public class InsertColumnsAction : WorksheetAction
    {
        public int Column { get; } public int Count { get; }
        public InsertColumnsAction(int col, int count) { Column = col; Count = count; }
        public override void Do() => Worksheet.InsertColumns(Column, Count);
    }
    public class RemoveColumnsAction : WorksheetAction
    {
        public int Column { get; } public int Count { get; }
        public RemoveColumnsAction(int col, int count) { Column = col; Count = count; }
        public override void Do() => Worksheet.DeleteColumns(Column, Count);
    }
    public class SetRangeBorderAction : WorksheetAction
    {
        public RangePosition Range { get; } public BorderPositions Position { get; } public RangeBorderStyle Style { get; }
        public SetRangeBorderAction(RangePosition range, BorderPositions pos, RangeBorderStyle style) { Range = range; Position = pos; Style = style; }
        public override void Do() => Worksheet.SetRangeBorders(Range, Position, Style);
    }
    public class MergeRangeAction : WorksheetAction
    {
        public RangePosition Range { get; }
        public MergeRangeAction(RangePosition range) { Range = range; }
        public override void Do() => Worksheet.MergeRange(Range);
    }
    public class UnmergeRangeAction : WorksheetAction
    {
        public RangePosition Range { get; }
        public UnmergeRangeAction(RangePosition range) { Range = range; }
        public override void Do() => Worksheet.UnmergeRange(Range);
    }
    public class SetRangeStyleAction : WorksheetAction
    {
        public RangePosition Range { get; } public WorksheetRangeStyle Style { get; }
        public SetRangeStyleAction(RangePosition range, WorksheetRangeStyle style) { Range = range; Style = new WorksheetRangeStyle(style); }
        public override void Do() => Worksheet.SetRangeStyles(Range, Style);
    }
    public class SetRangeDataFormatAction : WorksheetAction
    {
        public RangePosition Range { get; } public CellDataFormatFlag Format { get; } public object FormatArgs { get; }
        public SetRangeDataFormatAction(RangePosition range, CellDataFormatFlag format, object args) { Range = range; Format = format; FormatArgs = args; }
        public override void Do() => Worksheet.SetRangeDataFormat(Range, Format, FormatArgs);
    }
    public class SetCellDataAction : WorksheetAction
    {
        public CellPosition Position { get; } public object Data { get; }
        public SetCellDataAction(CellPosition pos, object data) { Position = pos; Data = data; }
        public override void Do() => Worksheet.SetCellData(Position, Data);
    }
    public class StepRangeFontSizeAction : WorksheetAction
    {
        static readonly float[] Sizes = { 6, 7, 8, 9, 10, 11, 12, 14, 16, 18, 20, 22, 24, 26, 28, 36, 48, 72 };
        public RangePosition Range { get; } public bool Enlarge { get; }
        public StepRangeFontSizeAction(RangePosition range, bool enlarge) { Range = range; Enlarge = enlarge; }
        public override void Do()
        {
            foreach (var p in Worksheet.Positions(Range))
            {
                var s = Worksheet.GetCellStyles(p).FontSize;
                float n = s;
                foreach (var z in Sizes) if (Enlarge ? z > s : z < s) { n = z; if (Enlarge) break; }
                Worksheet.SetRangeStyles(new RangePosition(p.Row, p.Col, 1, 1), new WorksheetRangeStyle { Flag = PlainStyleFlag.FontSize, FontSize = n });
            }
        }
    }
}
