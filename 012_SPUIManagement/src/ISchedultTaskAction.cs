/*
 * Declares paired callbacks that set and remove a scheduled state.
 */
namespace SPUIManagement
{
    public interface ISchedultTaskAction
    {
        void SetScheduled();
        void RemoveScheduled();
    }
}
