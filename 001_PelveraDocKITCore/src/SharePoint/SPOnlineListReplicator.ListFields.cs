using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;
using Microsoft.SharePoint.Client;
using Newtonsoft.Json;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Utilities;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>The list field step's state and helpers under the names it reads them.</summary>
    public partial class SPOnlineListReplicator
    {
        /// <summary>Why the last list column was not created.</summary>
        public string ErrorMessage { get; private set; }

        /// <summary>A column the target already has takes the source column's title, description and settings; false when it has none.</summary>
        private async Task<bool> MergeListFieldAsync(string targetPath, ISPFieldInfo field)
        {
            string body = JsonConvert.SerializeObject(new
            {
                __metadata = new { type = "SP.Field" },
                Title = field.DisplayName,
                Description = field.Description,
                Required = field.Required,
                Hidden = field.Hidden
            });
            using (HttpResponseMessage response = await RestApiHelper.MergeContentRequestAsync(body, string.Format(ApiEnum.GetField.ToDescription(), targetPath, field.InternalName)))
                return response.IsSuccessStatusCode;
        }
    }
}
