/*
 * Declares one callback, LoadHome, taking a job string and a run flag.
 */
namespace SPUIManagement
{
    public interface ILaunch
    {
        void LoadHome(string jobToSelect, bool isRunRequired);
    }
}
