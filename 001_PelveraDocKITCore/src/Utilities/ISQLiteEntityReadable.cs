/*
 * Lets an entity fill its own fields from a data reader's current row.
 */
using System.Data.Common;

namespace Pelvera.DocKIT.Core.Utilities
{
    public interface ISQLiteEntityReadable
    {
        void ReadEntity(DbDataReader reader);
    }
}
