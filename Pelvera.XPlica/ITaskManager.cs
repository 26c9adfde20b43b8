namespace Pelvera.XPlica
{
    /// <summary>Copies a SharePoint migration task under a new name.</summary>
    public interface ITaskManager
    {
        bool CopyTask(string sourceTaskName, string destinationTaskName, string userName, string password);
    }
}
