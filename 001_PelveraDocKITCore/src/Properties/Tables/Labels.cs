// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class Labels
    {
        internal const string AssignPermissionToPrincipalException = "Assign permission to principal exception";
        internal const string AssignUserPermission = "Assign user permission";
        internal const string AuditInProgress = "Audit in progress";
        internal const string AuditSkipped = "Audit skipped";
        internal const string AuditSuccess = "Audit success";
        internal const string ExceptionString = "Exception string";
        internal const string Group = "Group";
        internal const string PCLoMHCwMqULeRXUgdTNbA = "Pclo mhcw mq ule rxugd tnb a";
        internal const string PCLoMJKheQBEADUhCbAYbHVeaNEJ = " Unresolved users: {0}";
        internal const string PCLoMJKsUPDaRpkBOiPOucVMYOe = "Pclo mjks upda rpk boi pouc vmyoe";
        internal const string PCLoMJMxoFpPpegLeBVREmYOl = "Pclo mjmxo fp ppeg le bvrem yol";
        internal const string PCLoMJODMToFGbeIbDJAAlIL = "{0}/{1}";
        internal const string PCLoMJOMNXyNsahOaGHObApIE = "Pclo mjomnxy nsah oa ghob ap ie";
        internal const string PCLoMJOdTFbGBUUZfFeIioJ = "Pclo mjod tfb gbuuzf fe iio j";
        internal const string PCLoMJOyUBNrHIx = "Pclo mjoy ubnr hix";
        internal const string PCLoMJPHrHLgDxgoFNFGeGmMJECCBqTOycDYtVXwWz = "Pclo mjphr hlg dxgo fnfge gm mjeccbq toyc dyt vxw wz";
        internal const string PCLoMJPHrHLgDxgoFNFGinyQDAIyBBqMHpw = "Pclo mjphr hlg dxgo fnfginy qdaiy bbq mhpw";
        internal const string PCLoMJPHrHLgDxgoFNFJVaPJyQmygWrQkiCeKdaYnyAE = "{0}/_api/web/lists(guid'{1}')/breakroleinheritance(copyRoleAssignments=false,clearSubscopes=true)";
        internal const string PCLoMJbWBgDUV = ", ";
        internal const string PCLoMJbZTHw = "Pclo mjb zthw";
        internal const string PCLoMJbbFmHvdAyNnBAIq = "Pclo mjbb fm hvd ay nn baiq";
        internal const string PCLoMJezqMX = "Pclo mjezq mx";
        internal const string PCLoMJhLAenUhpfuZENOPrRoGHtRCaJwMCIWfe = "Pclo mjh laen uhpfu zenopr ro ght rca jw mciwfe";
        internal const string Permissions = "Permissions";
        internal const string ReplicatorCategory = "Replicator category";
        internal const string SitePermissionsCategory = "Site permissions category";
        internal const string User = "User";
    }
}
