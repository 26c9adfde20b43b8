/*
 * Plain data holder that groups a client ID, a CMPackageCloudStorageClient, an
 * SPOnlineClaimsContext, a JobExecution and a TemporaryAccessGranted flag; it has no logic, so
 * nothing is checked or defaulted and every reference starts null.
 */
using Pelvera.DocKIT.Core.SharePoint;

namespace Pelvera.DocKIT.Core.Azure
{
    public sealed class StorageClientSubmissionInformation
    {
        public string ClientID
        {
            get;
            set;
        }

        public CMPackageCloudStorageClient StorageClient
        {
            get;
            set;
        }

        public SPOnlineClaimsContext Context
        {
            get;
            set;
        }

        public JobExecution ClientJobExecution
        {
            get;
            set;
        }

        public bool TemporaryAccessGranted { get; set; }
    }
}
