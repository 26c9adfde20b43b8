/*
 * Holds one entry of a settings list for binding: a name, a description, path data with a height,
 * width and margin given as text, a TaskSettingsCategory and a dirty flag. Each setter stores its
 * field and then calls OnPropertyChanged with a DockitMessages name; no setter compares old and
 * new values.
 */
using System.ComponentModel;
using System.Runtime.CompilerServices;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.UX.ViewModel;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.Model
{
    public class SettingsModel: ViewModelBase
    {
        private string _settingsName = string.Empty;
        private string _settingsDescription = string.Empty;
        private string _pathData = string.Empty;
        /// <summary>
        /// HeightValue and WidthValue start as the text "25" rather than numbers, so a bound
        /// consumer receives strings, and an instance that never sets them reads back 25 for both.
        /// </summary>
        private string _pathHeightValue = "25";
        private string _pathWidthValue = "25";
        private string _marginValue = string.Empty;
        /// <summary>
        /// Category starts as TaskSettingsCategory.FileSettings, so an entry built without setting
        /// it falls into that category.
        /// </summary>
        private TaskSettingsCategory _category = TaskSettingsCategory.FileSettings;
        private bool _isDirty = false;

        public string SettingsName
        {
            get { return _settingsName; }
            set
            {
                _settingsName = value;
                OnPropertyChanged(DockitMessages.SettingsName);
            }
        }
        public string SettingsDescription
        {
            get { return _settingsDescription; }
            set
            {
                _settingsDescription = value;
                OnPropertyChanged(DockitMessages.Settings_Description);
            }
        }
        public string PathData
        {
            get { return _pathData; }
            set
            {
                _pathData = value;
                OnPropertyChanged(DockitMessages.PathData);
            }
        }
        public string HeightValue
        {
            get { return _pathHeightValue; }
            set
            {
                _pathHeightValue = value;
                OnPropertyChanged(DockitMessages.HeightValue);
            }
        }
        public string WidthValue
        {
            get { return _pathWidthValue; }
            set
            {
                _pathWidthValue = value;
                OnPropertyChanged(DockitMessages.WidthValue);
            }
        }
        public string MarginValue
        {
            get { return _marginValue; }
            set
            {
                _marginValue = value;
                OnPropertyChanged(DockitMessages.MarginValue);
            }
        }
        public TaskSettingsCategory Category
        {
            get { return _category; }
            set
            {
                _category = value;
                OnPropertyChanged(DockitMessages.Category);
            }
        }
        /// <summary>
        /// IsDirty changes only through its own setter; editing the name, description or any other
        /// property here leaves it false unless a caller sets it.
        /// </summary>
        public bool IsDirty
        {
            get { return _isDirty; }
            set { _isDirty = value;
                OnPropertyChanged(DockitMessages.IsDirty);
            }
        }
    }
}
