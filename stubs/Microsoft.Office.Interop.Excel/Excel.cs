// Stand-in for the Excel automation interfaces (Excel is not installed here and no COM runs):
// only the members the FSMetaX sheet-name check calls. No class implements them, so activating
// Excel by its ProgID fails and the check takes its own failure path.
using System.Collections;

namespace Microsoft.Office.Interop.Excel
{
    public interface Application
    {
        Workbooks Workbooks { get; }
    }

    public interface Workbooks
    {
        Workbook Open(string Filename);
    }

    public interface _Workbook
    {
        void Close();
    }

    public interface Workbook : _Workbook
    {
        IEnumerable Worksheets { get; }
    }

    public interface Worksheet
    {
        string Name { get; }
    }
}
