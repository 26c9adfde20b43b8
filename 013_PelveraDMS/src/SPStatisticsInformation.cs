/*
 * Holds double-valued counts and a size for a source, plus source and target URL strings, as a
 * plain property bag; nothing here computes, checks or combines the values, and the empty
 * constructor leaves every count at zero and both URLs null.
 */
using Pelvera.Common;

namespace Pelvera.DMS
{
   public class SPStatisticsInformation
    {
        public double SourceWebs { get; set; }
        public double SourceLists { get; set; }
        public double SourceFiles { get; set; }
        public double SourceFolders { get; set; }
        public double SourceItems { get; set; }
        public double SourceSize { get; set; }
        public double SourceColumns { get; set; }
        public double SourceViews { get; set; }
        public double SourcePermissions { get; set; }
        public double SourceContentTypes { get; set; }
        public string SourceURL { get; set; }
        public string TargetURL { get; set; }

        #region "Costructors"

        public SPStatisticsInformation()
        {
        }

      

        #endregion  //Constructors
    }
}
