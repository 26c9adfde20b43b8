using System.ComponentModel;

namespace ListMetadataCollator.Model
{
    /// <summary>
    /// One column of the connected list as the export page shows it: internal and display name,
    /// column type, and whether it is chosen for export.
    /// </summary>
    public class SPConnectionModel : INotifyPropertyChanged
    {
        private bool _isSelected;

        public event PropertyChangedEventHandler PropertyChanged;

        public string FieldInternalName { get; set; }
        public string FieldDisplayName { get; set; }
        public string ColumnType { get; set; }

        public bool IsSelected
        {
            get { return _isSelected; }
            set
            {
                _isSelected = value;
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(IsSelected)));
            }
        }
    }
}
