// Stand-in for the spreadsheet library, written from the callers: the grid control, its sheets and undo stack.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using unvell.ReoGrid.Events;

namespace unvell.ReoGrid
{
    public class WorksheetCollection : IEnumerable<Worksheet>
    {
        internal readonly List<Worksheet> list = new List<Worksheet>();
        public Worksheet this[int index] => list[index];
        internal Worksheet this[string name] => list.Find(w => w.Name == name);
        public int Count => list.Count;
        public IEnumerator<Worksheet> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => list.GetEnumerator();
    }

    public partial class ReoGridControl : Control
    {
        readonly WorksheetCollection sheets = new WorksheetCollection();
        readonly List<WorksheetAction> undo = new List<WorksheetAction>(), redo = new List<WorksheetAction>();
        Worksheet current;
        WorkbookSettings wbSettings = WorkbookSettings.Default;

        public ReoGridControl()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.Selectable | ControlStyles.ResizeRedraw, true);
            AddWorksheet(CreateWorksheet());
            InitView();
        }
        partial void InitView();

        public event EventHandler CurrentWorksheetChanged;
        public event EventHandler<WorksheetScrolledEventArgs> WorksheetScrolled;
        public event EventHandler<WorkbookActionEventArgs> ActionPerformed;

        public ContextMenuStrip ColumnHeaderContextMenuStrip { get; set; }
        public ContextMenuStrip RowHeaderContextMenuStrip { get; set; }
        public ContextMenuStrip LeadHeaderContextMenuStrip { get; set; }
        public ContextMenuStrip SheetTabContextMenuStrip { get; set; }
        public string Script { get; set; }
        public bool SheetTabNewButtonVisible { get; set; } = true;
        public bool SheetTabVisible { get; set; } = true;
        public int SheetTabWidth { get; set; } = 60;
        public bool ShowScrollEndSpacing { get; set; } = true;

        public WorksheetCollection Worksheets => sheets;
        public Worksheet CurrentWorksheet
        {
            get => current;
            set
            {
                if (value == current || (value != null && !sheets.list.Contains(value))) return;
                EndEdit(true);
                current = value;
                Invalidate();
                if (current == null) return;
                CurrentWorksheetChanged?.Invoke(this, EventArgs.Empty);
                current.FirstActivate = false;
            }
        }
        public Worksheet CreateWorksheet(string name = null)
        {
            int n = sheets.Count + 1;
            while (name == null) { name = "Sheet" + n++; if (sheets[name] != null) name = null; }
            return new Worksheet(name);
        }
        public void AddWorksheet(Worksheet ws) => InsertWorksheet(sheets.Count, ws);
        internal void InsertWorksheet(int index, Worksheet ws)
        {
            ws.Control = this;
            sheets.list.Insert(index, ws);
            if (current == null) CurrentWorksheet = ws;
            Invalidate();
        }
        public bool RemoveWorksheet(int index)
        {
            if (index < 0 || index >= sheets.Count) return false;
            var ws = sheets[index];
            sheets.list.RemoveAt(index);
            ws.Control = null;
            undo.RemoveAll(a => a.Worksheet == ws); redo.RemoveAll(a => a.Worksheet == ws);
            if (ws == current) CurrentWorksheet = sheets.Count == 0 ? null : sheets[Math.Min(index, sheets.Count - 1)];
            Invalidate();
            return true;
        }
        public bool RemoveWorksheet(Worksheet ws) => RemoveWorksheet(GetWorksheetIndex(ws));
        public int GetWorksheetIndex(Worksheet ws) => sheets.list.IndexOf(ws);

        public void SetSettings(WorkbookSettings s, bool on) { wbSettings = on ? wbSettings | s : wbSettings & ~s; OnSettingsChanged(); }
        public bool HasSettings(WorkbookSettings s) => (wbSettings & s) == s;
        partial void OnSettingsChanged();

        public void DoAction(WorksheetAction action) => DoAction(current, action);
        internal void DoAction(Worksheet ws, WorksheetAction action)
        {
            action.Worksheet = ws;
            action.Before = ws.Snapshot();
            action.Do();
            action.After = ws.Snapshot();
            undo.Add(action);
            redo.Clear();
            ActionPerformed?.Invoke(this, new WorkbookActionEventArgs(action));
        }
        internal void ClearActionHistory() { undo.Clear(); redo.Clear(); }
        public bool CanUndo() => undo.Count > 0;
        public bool CanRedo() => redo.Count > 0;
        /// <summary>
        /// Undo and Redo raise ActionPerformed here. ReoGrid raises its separate Undid and Redid
        /// events for them.
        /// </summary>
        public void Undo()
        {
            if (undo.Count == 0) return;
            var a = undo[undo.Count - 1];
            undo.RemoveAt(undo.Count - 1);
            a.Worksheet.Revert(a.After, a.Before);
            redo.Add(a);
            ActionPerformed?.Invoke(this, new WorkbookActionEventArgs(a));
        }
        public void Redo()
        {
            if (redo.Count == 0) return;
            var a = redo[redo.Count - 1];
            redo.RemoveAt(redo.Count - 1);
            a.Worksheet.Revert(a.Before, a.After);
            undo.Add(a);
            ActionPerformed?.Invoke(this, new WorkbookActionEventArgs(a));
        }

        internal void RaiseScrolled(float dx, float dy) => WorksheetScrolled?.Invoke(this, new WorksheetScrolledEventArgs(current, dx, dy));
    }
}
