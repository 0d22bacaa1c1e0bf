// Stand-in for the spreadsheet library, written from the callers: column filters.
namespace unvell.ReoGrid.Data
{
    public class AutoColumnFilter
    {
        public Worksheet Worksheet { get; internal set; }
        public RangePosition ApplyRange { get; set; }
        public AutoColumnFilter(Worksheet ws, RangePosition range) { Worksheet = ws; ApplyRange = range; }
        public void Apply() { }
        public void Detach() { }
    }
}

namespace unvell.ReoGrid.Actions
{
    public class CreateAutoFilterAction : WorksheetAction
    {
        public RangePosition Range { get; }
        public Data.AutoColumnFilter AutoColumnFilter { get; private set; }
        public CreateAutoFilterAction(RangePosition range) { Range = range; }
        public override void Do() => AutoColumnFilter = new Data.AutoColumnFilter(Worksheet, Range);
    }
}
