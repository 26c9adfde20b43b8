using System.Collections.Generic;
using Microsoft.SharePoint.Client;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public partial class SPListCache
    {
        /// <summary>The address of the web the list is in, from which its views' web parts are addressed.</summary>
        public string Url => _parentWeb.Url;

        /// <summary>Every column of the target list, hidden ones included, as the site reads them now.</summary>
        public IEnumerable<Field> AllFields
        {
            get
            {
                using (ClientContext ctx = _spOnlineClaimsContext.CreateClientContext(_parentWeb.Url))
                {
                    FieldCollection fields = ctx.Web.Lists.GetById(_id).Fields;
                    ctx.Load(fields);
                    ctx.ExecuteQuery();
                    return fields;
                }
            }
        }
    }
}
