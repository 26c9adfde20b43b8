using System;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Settings;
using Pelvera.DocKIT.UX.Model;
using SPUIManagement.Wizards.Views;

namespace Pelvera.DocKIT.UX.ViewModel
{
    /// <summary>The file share list of the explorer: the folders and files of the current source folder.</summary>
    public class FileShareListViewModel : ViewModelBase
    {
    }
}
