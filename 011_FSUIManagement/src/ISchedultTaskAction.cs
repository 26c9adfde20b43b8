/*
 * Contract for setting or removing a scheduled state on an implementer.
 */
namespace FSUIManagement
{
    public interface ISchedultTaskAction
    {
        void SetScheduled();

        void RemoveScheduled();
    }
}
