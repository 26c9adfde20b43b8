/// <summary>
/// Names of the task history table of a run and of its files; also used by the progress hub.
/// </summary>
public static class DMSConstants
{
    public const string PRODUCTNAME = "Pelvera.DMS";
    public const string TASKHISTORY = "TaskHistory";
    public const string THTASKNAME = "TaskName";
    public const string THSOURCE = "Source";
    public const string THSTARTTIME = "StartTime";
    public const string THENDTIME = "EndTime";
    public const string THSTATUS = "Status";
    public const string THSTATISTICS = "Statistics";
    public const string THARCHIVED = "Archived";
    public const string THUNREAD = "Unread";
    public const string THEXCEPTION = "Exception";
    public const string THSERVERS = "Servers";
    public const string THRUNNINGSERVER = "RunningServer";
    public const string XMLFILENAME = "TaskHistory.xml";
    public const string cXML = ".xml";
    public const string CANNOTLOADFILE = "The task history file cannot be loaded";
}
