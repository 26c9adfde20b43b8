using System.Collections.Generic;
using Pelvera.DMS.Controls;

namespace Pelvera.DMS
{
    /// <summary>Reads a task's activity log into its pages, one page view at a time.</summary>
    public interface ITaskActivityViewer
    {
        string TaskName { get; set; }
        string TaskType { get; set; }
        string ActivityLogPath { get; set; }
        List<IActivityPageView> TaskActivityPages { get; set; }
        void Initialize(string pageViewName);
        void Load(string pageViewName);
        bool CancelLoad(string pageViewName);
    }

    /// <summary>Saves an activity page to a file, or opens the log folder.</summary>
    public interface ITaskActivityPersistable
    {
        bool CanSerialize { get; set; }
        bool CanOpenLogFolder { get; set; }
        void Serialize(string pageViewName, string fileName);
        void OpenActivityLogFolder();
    }

    /// <summary>A task as the activity viewer names it.</summary>
    public interface ITask
    {
        string TaskName { get; }
        string TaskType { get; }
        bool IsManagementTaskType { get; }
    }

    /// <summary>One run of a task in its history.</summary>
    public interface ITaskHistory
    {
        string StartTime { get; }
        string EndTime { get; }
        string ElapsedTime { get; }
        string Remarks { get; }
        string DomainUserName { get; }
        string ActivityLogPath { get; }
        bool Unread { get; set; }
        bool Unlock { get; set; }
    }

    /// <summary>Moves the activity viewer from one task run to the next.</summary>
    public interface ITaskActivityController : ITask
    {
        bool CanMoveNext();
        bool CanMovePrevious();
        bool DoNext();
        bool DoPrevious();
        void SetFlagAsRead();
        int UnreadItemCount { get; }
    }
}

namespace Pelvera.DMS.Controls
{
    /// <summary>One page of the activity viewer.</summary>
    public interface IActivityPageView
    {
        string PageViewName { get; }
        string Description { get; set; }
        bool IsLoaded { get; set; }
        object ContentView { get; }
        object View { get; }
    }

    public interface IAdvancedActivityPageView : IActivityPageView
    {
        string BannerText { get; set; }
        string FooterText { get; set; }
    }

    public interface IFilterableActivityPageView : IAdvancedActivityPageView
    {
        object FilterControl { get; }
        object ErrorControl { get; }
        object WarningControl { get; }
        object IgnoredControl { get; }
        object SuccessControl { get; }
    }
}
