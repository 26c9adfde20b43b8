namespace Pelvera.Dockit.AllList
{
    /// <summary>The list tasks' data folders, which are those of every task of the program.</summary>
    public class TaskManagerBase : Pelvera.XPlica.TaskManagerBase
    {
    }
}
