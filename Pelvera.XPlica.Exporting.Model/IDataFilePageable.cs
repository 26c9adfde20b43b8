using System.Data;

namespace Pelvera.XPlica.Exporting.Model
{
    /// <summary>A data file the viewer reads a page of rows at a time.</summary>
    public interface IDataFilePageable
    {
        string FileName { get; set; }
        DataTable ContentTable { get; }
        void ReadPage(int startIndex, int count);
    }
}
