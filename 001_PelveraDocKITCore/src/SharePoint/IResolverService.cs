/*
 * Async Resolve returns a success flag; ResolvedEntities lists the resolved items of type T.
 */
using System.Collections.Generic;
using System.Threading.Tasks;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public interface IResolverService<T>
    {
        Task<bool> Resolve();
        IList<T> ResolvedEntities { get; }
    }
}
