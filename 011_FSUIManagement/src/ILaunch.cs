/*
 * Contract for loading the home view with a job to select and a run flag.
 */
namespace FSUIManagement
{
    public interface ILaunch
    {
        void LoadHome(string jobToSelect, bool isRunRequired);
    }
}
