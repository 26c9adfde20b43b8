using Pelvera.XPlica;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The rules a job's name must keep: it names the job's folder and files.</summary>
    public static class Validate
    {
        internal const int MaxJobNameLength = 100;

        // The characters no Windows file name holds, wherever the program runs.
        private static readonly char[] InvalidJobNameChars = "\\/:*?\"<>|".ToCharArray();

        /// <summary>True when the name can be a file name.</summary>
        public static bool IsValidFileName(string name)
        {
            return TaskManagerBase.IsValidFileName(name);
        }

        /// <summary>An empty string when the job name is accepted, else the error to show.</summary>
        public static string validation(string name)
        {
            if (name.Trim().Length > MaxJobNameLength)
                return string.Format("Enter up to {0} characters.", MaxJobNameLength);
            if (!IsValidFileName(name.Trim()) || name.IndexOfAny(InvalidJobNameChars) >= 0)
                return "The job name can't hold any of these characters: \\ / : * ? \" < > |";
            return string.Empty;
        }
    }
}
