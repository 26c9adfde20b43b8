using System.Threading.Tasks;

namespace Pelvera.DocKIT.Core.SharePoint
{
    public sealed partial class SPMetadataInterpreter
    {
        private sealed partial class SPContentTypeRenderer
        {
            public SPContentTypeRenderer(SPFieldCache field, SPMetadataInterpreter interpreter)
                : base(field, interpreter)
            {
            }

            /// <summary>The item id a list item address names (…/Items(19) gives 19).</summary>
            protected override Task InterpretAsync()
            {
                string key, result;
                if (RemoveKeyFromValue(RawValue, out key, out result))
                {
                    Result.Properties[0].Value = result;
                    Result.Fields[0].Value = result;
                    Result.Status = SPMetadataStatus.Valid;
                }
                else
                {
                    Result.Status = SPMetadataStatus.Invalid;
                    Result.ErrorCode = SPMetadataErrorCode.NotConvertible;
                }
                return Task.CompletedTask;
            }
        }

        private sealed partial class PlaceholderMetadataInterpretor
        {
            /// <summary>The value is kept as it stands in the source.</summary>
            protected override Task InterpretAsync()
            {
                Result.Properties[0].Value = RawValue;
                Result.Fields[0].Value = RawValue;
                Result.Status = SPMetadataStatus.Valid;
                return Task.CompletedTask;
            }
        }
    }
}
