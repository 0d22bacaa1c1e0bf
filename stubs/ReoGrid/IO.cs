// Stand-in for the spreadsheet library, written from the callers: loading and saving workbooks.
namespace unvell.ReoGrid
{
    public partial class ReoGridControl
    {
        public void Load(string path) { }
        public void Save(string path) { }
    }
}
