using System.Collections.Generic;

namespace Pelvera.DMS
{
    /// <summary>Copies tasks and tells whether a naming rule or template is in use by a task.</summary>
    public interface ITaskManager
    {
        bool CopyTask(string sourceTaskName, string destinationTaskName, string userName, string password);
        bool IsNamingRuleBeginUsed(string namingRuleName);
        bool IsTemplateBeginUsed(string templateName);
        bool IsPermissionsMappingTemplateBeginUsed(string templateName, int index);
        Dictionary<string, string> TaskList();
    }
}
