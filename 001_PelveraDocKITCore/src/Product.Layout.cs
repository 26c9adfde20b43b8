namespace Pelvera.DocKIT.Core
{
    public static partial class Product
    {
        /// <summary>The width of the file share column once a project is open.</summary>
        public const double GET_BDR_FS_COLUMN_WIDTH = 355;

        /// <summary>What follows a project's name in the page's trail.</summary>
        public const string NAME_SUFFIX = " - " + Name;
    }
}
