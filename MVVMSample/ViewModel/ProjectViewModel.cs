using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace MVVMSample.ViewModel
{
    /// <summary>
    /// The FSMetaX wizard's shared state: the folders to export with their options, the chosen
    /// item kind (files, folders or both) and the property names chosen as columns.
    /// </summary>
    public class ProjectViewModel
    {
        public string _radioButtonOption = string.Empty;
        public List<string> _userList = new List<string>();

        public ObservableCollection<ProjectModel> ItemsCollection { get; } = new ObservableCollection<ProjectModel>();

        public ObservableCollection<ProjectModel> ListViewPathComboBox { get; } = new ObservableCollection<ProjectModel>();

        public List<string> UserList
        {
            get { return _userList; }
        }
    }
}
