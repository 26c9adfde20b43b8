// The program's own string table, which the sources read but do not hold, written from its callers.
namespace Pelvera.DocKIT.Core
{
    internal static partial class StatusMessages
    {
        internal const string CATG_CONTENT_ITEM = "Catg content item";
        internal const string FAILURE = "Failure";
        internal const string MIGRATE_SECURITIES_CURRRIGHTS_W01_3 = "Migrate securities currrights w01";
        internal const string MIGRATE_SECURITIES_TARGET_UNKOWN = "Migrate securities target unkown";
        internal const string MSG_E02_2COMBINED = "Msg e02 2 combined";
        internal const string MSG_E02_2_MAPPEDUSER = "Msg e02 2 mappeduser";
        internal const string MSG_E02_3_COMPLETED = "Msg e02 3 completed";
        internal const string MSG_E02_4COMBINED = "Msg e02 4 combined";
        internal const string MSG_E02_4_EMPTYGROUPID = "Msg e02 4 emptygroupid";
        internal const string MSG_E02_4_EMPTYGROUPS = "Msg e02 4 emptygroups";
        internal const string MSG_M02_5_COMPLETED = "Msg m02 5 completed";
        internal const string MSG_W02_3_UNKNOWNSITECOLLECTION = "Msg w02 3 unknownsitecollection";
        internal const string MSG_W02_ASSIGN_USER_SECURITIES = "Msg w02 assign user securities";
        internal const string SUCCESS = "Success";
        internal const string UNABLE_TO_MIGRATE_LIST_PERMISSIONS = "Unable to migrate list permissions";
        internal const string UNABLE_TO_MIGRATE_PERMISSION = "Unable to migrate permission";
        internal const string UNABLE_TO_MIGRATE_PERMISSIONS = "Unable to migrate permissions";
        internal const string UNABLE_TO_MIGRATE_ROLEDEF = "Unable to migrate roledef";
        internal const string USER_SECURITIES = "User securities";
    }
}
