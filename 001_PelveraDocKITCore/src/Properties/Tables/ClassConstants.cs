// The program's own log names, which the views read but no file holds, written from their callers.
namespace Pelvera.DocKIT.Core
{
    public static class ClassConstants
    {
        public const string HistoryLog = "HistoryLog";
        public const string ErrorAtEditMode = "Error in edit mode";
    }

    public static class ProjectConstant
    {
        public const string EXCEPTION_MESSAGE = "Exception";
    }
}
