// Stand-in for the spreadsheet library, written from the callers: formulas.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;

namespace unvell.ReoGrid
{
    public partial class Cell
    {
        internal string formula;
        internal object formulaValue;
        public string Formula
        {
            get => formula;
            set
            {
                formula = string.IsNullOrWhiteSpace(value) ? null : value.Trim().TrimStart('=');
                if (formula == null) return;
                Worksheet.hasFormulas = true;
                Worksheet.Evaluate(this, new HashSet<Cell>(), new HashSet<Cell>());
                Worksheet.Recalculate();
                Worksheet.Invalidate();
            }
        }
    }

    public partial class Worksheet
    {
        bool recalculating, rowsHooked;
        internal bool hasFormulas;

        // Data set by hand replaces a formula; text starting with "=" becomes one.
        partial void OnCellDataChanged(Cell cell)
        {
            if (recalculating) return;
            if (cell.data is string s && s.Length > 1 && s[0] == '=') { cell.Formula = s; return; }
            if (cell.formula != null && !ReferenceEquals(cell.data, cell.formulaValue)) cell.formula = null;
            hasFormulas |= cell.formula != null;
            Recalculate();
        }

        internal void Recalculate()
        {
            if (recalculating || !hasFormulas || !HasSettings(WorksheetSettings.Formula_AutoUpdateReferenceCell)) return;
            if (!rowsHooked) { rowsHooked = true; RowsHeightChanged += (s, e) => Recalculate(); }
            var done = new HashSet<Cell>();
            foreach (var c in cells.Values.Where(c => c.formula != null).ToList()) Evaluate(c, done, new HashSet<Cell>());
            Invalidate();
        }

        internal void Evaluate(Cell c, HashSet<Cell> done, HashSet<Cell> busy)
        {
            if (c.formula == null || done.Contains(c)) return;
            if (!busy.Add(c)) throw new FormulaException("#REF!");
            object v;
            bool was = recalculating;
            recalculating = true;
            try { v = new FormulaParser(c, done, busy).Run(); }
            catch (FormulaException e) { v = e.Message; }
            catch (Exception) { v = "#VALUE!"; }
            finally { recalculating = was; }
            busy.Remove(c);
            done.Add(c);
            c.data = c.formulaValue = v;
        }
    }

    class FormulaException : Exception { public FormulaException(string code) : base(code) { } }

    // Evaluates a formula while reading it: comparisons < & < + - < * / < unary minus < values.
    class FormulaParser
    {
        static readonly Regex Word = new Regex(@"\G\$?[A-Za-z_][A-Za-z0-9_.]*\$?[0-9]*"), Num = new Regex(@"\G[0-9]*\.?[0-9]+([eE][-+]?[0-9]+)?"),
            Ref = new Regex(@"^\$?([A-Za-z]{1,3})\$?([0-9]+)$");
        readonly Cell cell; readonly Worksheet ws; readonly string s; readonly HashSet<Cell> done, busy; int p;

        public FormulaParser(Cell cell, HashSet<Cell> done, HashSet<Cell> busy) { this.cell = cell; ws = cell.Worksheet; s = cell.formula; this.done = done; this.busy = busy; }

        public object Run()
        {
            var v = Compare();
            if (Peek() != '\0') throw new FormulaException("#NAME?");
            return v is RangePosition ? throw new FormulaException("#VALUE!") : v;
        }

        char Peek() { while (p < s.Length && char.IsWhiteSpace(s[p])) p++; return p < s.Length ? s[p] : '\0'; }
        bool Eat(string t) { Peek(); if (string.CompareOrdinal(s, p, t, 0, t.Length) != 0) return false; p += t.Length; return true; }

        object Compare()
        {
            var a = Concat();
            foreach (var op in new[] { "<>", "<=", ">=", "=", "<", ">" })
                if (Eat(op))
                {
                    int d = Cmp(a, Concat());
                    switch (op) { case "=": return d == 0; case "<>": return d != 0; case "<": return d < 0; case ">": return d > 0; case "<=": return d <= 0; default: return d >= 0; }
                }
            return a;
        }
        object Concat() { var a = Add(); while (Eat("&")) a = Str(a) + Str(Add()); return a; }
        object Add()
        {
            var a = Mul();
            for (; ; )
                if (Eat("+")) a = Dbl(a) + Dbl(Mul());
                else if (Eat("-")) a = Dbl(a) - Dbl(Mul());
                else return a;
        }
        object Mul()
        {
            var a = Unary();
            for (; ; )
                if (Eat("*")) a = Dbl(a) * Dbl(Unary());
                else if (Eat("/")) { var b = Dbl(Unary()); a = b == 0 ? throw new FormulaException("#DIV/0!") : Dbl(a) / b; }
                else return a;
        }
        object Unary() => Eat("-") ? -Dbl(Unary()) : Eat("+") ? Dbl(Unary()) : Value();

        object Value()
        {
            char c = Peek();
            if (c == '(') { p++; var v = Compare(); if (!Eat(")")) throw new FormulaException("#NAME?"); return v; }
            if (c == '"')
            {
                int e = p + 1; var sb = new System.Text.StringBuilder();
                for (; ; e++)
                {
                    if (e >= s.Length) throw new FormulaException("#NAME?");
                    if (s[e] == '"') { if (e + 1 < s.Length && s[e + 1] == '"') { sb.Append('"'); e++; } else break; }
                    else sb.Append(s[e]);
                }
                p = e + 1; return sb.ToString();
            }
            var m = Num.Match(s, p);
            if (m.Success) { p += m.Length; return double.Parse(m.Value, CultureInfo.InvariantCulture); }
            m = Word.Match(s, p);
            if (!m.Success) throw new FormulaException("#NAME?");
            p += m.Length;
            string w = m.Value;
            if (Eat("(")) return Call(w);
            var a = ToPos(w);
            if (a == null) return w.Equals("TRUE", StringComparison.OrdinalIgnoreCase) ? true : w.Equals("FALSE", StringComparison.OrdinalIgnoreCase) ? (object)false : throw new FormulaException("#NAME?");
            if (Eat(":"))
            {
                Peek();
                m = Word.Match(s, p);
                var b = m.Success ? ToPos(m.Value) : null;
                if (b == null) throw new FormulaException("#REF!");
                p += m.Length;
                var r = new RangePosition(Math.Min(a.Value.Row, b.Value.Row), Math.Min(a.Value.Col, b.Value.Col), Math.Abs(a.Value.Row - b.Value.Row) + 1, Math.Abs(a.Value.Col - b.Value.Col) + 1);
                foreach (var f in ws.cells.Values.Where(x => x.formula != null && r.Contains(x.Row, x.Column)).ToList()) ws.Evaluate(f, done, busy);
                return r;
            }
            var target = ws.GetCell(a.Value.Row, a.Value.Col);
            if (target == null) return null;
            ws.Evaluate(target, done, busy);
            return target.data;
        }

        CellPosition? ToPos(string w)
        {
            var m = Ref.Match(w);
            if (!m.Success) return null;
            int col = 0;
            foreach (char ch in m.Groups[1].Value.ToUpperInvariant()) col = col * 26 + ch - 'A' + 1;
            int row = int.Parse(m.Groups[2].Value) - 1;
            if (row < 0 || row >= ws.RowCount || col > ws.ColumnCount) throw new FormulaException("#REF!");
            return new CellPosition(row, col - 1);
        }

        object Call(string name)
        {
            var args = new List<object>();
            if (!Eat(")"))
            {
                do args.Add(Peek() == ',' || Peek() == ')' ? null : Compare()); while (Eat(","));
                if (!Eat(")")) throw new FormulaException("#NAME?");
            }
            // Only names registered in CustomFunctions are found here, so built-in functions such
            // as SUM or IF give #NAME? in this stub, unlike ReoGrid, which evaluates its built-in
            // functions itself.
            if (!unvell.ReoGrid.Formula.FormulaExtension.CustomFunctions.TryGetValue(name, out var f)) throw new FormulaException("#NAME?");
            return f(cell, args.ToArray());
        }

        static bool TryDbl(object v, out double d)
        {
            d = 0;
            switch (v)
            {
                case null: return true;
                case bool b: d = b ? 1 : 0; return true;
                case string t: return double.TryParse(t, NumberStyles.Float, CultureInfo.CurrentCulture, out d) || double.TryParse(t, NumberStyles.Float, CultureInfo.InvariantCulture, out d);
                case IConvertible c when !(v is DateTime): d = c.ToDouble(CultureInfo.InvariantCulture); return true;
                default: return false;
            }
        }
        static double Dbl(object v) => TryDbl(v, out var d) ? d : throw new FormulaException("#VALUE!");
        static string Str(object v) => v is RangePosition ? throw new FormulaException("#VALUE!") : v is bool b ? (b ? "TRUE" : "FALSE") : Convert.ToString(v, CultureInfo.CurrentCulture);
        static int Cmp(object a, object b) => TryDbl(a, out var x) && TryDbl(b, out var y) ? x.CompareTo(y) : string.Compare(Str(a), Str(b), StringComparison.CurrentCultureIgnoreCase);
    }
}
namespace unvell.ReoGrid.Formula
{
    public static class FormulaExtension
    {
        public static Dictionary<string, Func<Cell, object[], object>> CustomFunctions { get; } = new Dictionary<string, Func<Cell, object[], object>>(StringComparer.OrdinalIgnoreCase);
    }
}
