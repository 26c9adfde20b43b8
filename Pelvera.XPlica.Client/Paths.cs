using System;
using System.IO;

namespace Pelvera.XPlica.Client
{
    /// <summary>Files the SharePoint wizard opens from the program folder.</summary>
    public static class Paths
    {
        public static class Client
        {
            /// <summary>The sample metadata files the metadata page offers to open.</summary>
            public static string SampleCsvFilePath => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Samples", "Metadata.csv");
            public static string SampleExcelFilePath => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Samples", "Metadata.xlsx");
        }
    }
}
