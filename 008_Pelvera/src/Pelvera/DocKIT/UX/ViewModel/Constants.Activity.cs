namespace Pelvera.DocKIT.UX.ViewModel
{
    internal static partial class Constants
    {
        // The usage statistics file the job runner keeps in the program's data folder, and the
        // words the activity views put between its figures.
        internal const string ProductStatisticsFileName = "ProductStatistics.xml";
        internal const string Out = " / ";
        internal const string Files = " files, ";
        internal const string Folders = " folders";
    }
}
