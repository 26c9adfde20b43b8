/*
 * Declares the calls a job page must handle: reloading, starting a job of a given type, showing or
 * retrying an instance against the instance list, removing an instance, reloading a retried job
 * and running an action.
 */
using System.Collections.Generic;

namespace DMSHome.Pages
{
    public interface IActions
    {
        void Reload(bool isCancelled, bool IsNewTask);
        void StartNewJob(string jobType);
        void ShowActivity(JobInstanceListItem details, List<JobInstanceListItem> jobInstances);
        void Retry(JobInstanceListItem detail,List<JobInstanceListItem>jobInstances, JobListItem FavoriteItem = null);
        void RemoveInstance(JobInstanceListItem detail);

        void ReloadRetryJob(JobListItem selectedItem);
        void DoAction(bool doesValidated, bool runRequires = false, JobListItem FavoriteItem = null);

    }
}
