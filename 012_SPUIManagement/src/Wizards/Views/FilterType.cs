/*
 * Lists the four levels a filter can target: web, list, folder and file.
 */
namespace SPUIManagement.Wizards.Views
{
    public enum FilterType
    {
        Web,
        List,
        Folder,
        File
    }
}
