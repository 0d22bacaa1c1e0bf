// Stand-in for the spreadsheet library, written from the callers: formulas.
using System;
using System.Collections.Generic;

namespace unvell.ReoGrid
{
    public partial class Cell
    {
        public string Formula { get; set; }
    }
}

namespace unvell.ReoGrid.Formula
{
    public static class FormulaExtension
    {
        public static Dictionary<string, Func<Cell, object[], object>> CustomFunctions { get; } = new Dictionary<string, Func<Cell, object[], object>>(StringComparer.OrdinalIgnoreCase);
    }
}
