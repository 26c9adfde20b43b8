namespace DMSHome.Pages
{
    /// <summary>
    /// The template store a task wizard is handed (the job list passes itself); no member of it is
    /// read yet.
    /// </summary>
    public interface ITemplateManager
    {
    }
}
