namespace Pelvera.DocKIT.UX.View
{
    public static partial class StringConstants
    {
        /// <summary>The place a failed file share explorer load is logged under.</summary>
        public const string ConnectionManage = "ConnectionManage";
        public const string SourceDirectoryExists = "SourceDirectoryExists";
    }
}
