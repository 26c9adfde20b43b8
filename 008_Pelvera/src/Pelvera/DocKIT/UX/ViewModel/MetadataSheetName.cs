/*
 * Holds a sheet's name and index as strings that start empty, not null, and raises a change
 * notification named after the property on every set.
 */
using System.Windows;
using System.Windows.Controls;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    public class MetadataSheetName : ViewModelBase
    {
        private string sheetName = string.Empty;
        public string SheetName
        {
            get
            {
                return sheetName;
            }
            set
            {
                // The notification fires even when the new value equals the old one, because
                // nothing compares them first.
                sheetName = value;
                OnPropertyChanged("SheetName");
            }

        }
        private string sheetIndex = string.Empty;
        public string SheetIndex
        {
            get
            {
                return sheetIndex;
            }
            set
            {
                sheetIndex = value;
                OnPropertyChanged("SheetIndex");
            }

        }
    }

}
