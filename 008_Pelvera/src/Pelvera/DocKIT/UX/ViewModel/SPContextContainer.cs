/*
 * Plain holder of SharePoint contexts in public fields, all null until assigned: the current
 * online context, online contexts keyed by string, granted ones, and a claims context.
 */
using System.Collections.Generic;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public class SPContextContainer
    {
        public SPOnlineClaimsContext _currentContext;
        public Dictionary<string, SPOnlineClaimsContext> _allUserContexts;
        public List<SPOnlineClaimsContext> _grantedUserContexts;
        public SPClaimsContext _spContext;

        public SPContextContainer() { }
    }
}
