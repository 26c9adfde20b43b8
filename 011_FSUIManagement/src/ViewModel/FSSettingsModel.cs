/*
 * View model exposing a bindable error-indicator visibility that starts collapsed and notifies
 * bound views when changed.
 */
using System.Windows;
using SPUIManagement.Wizards.Views;

namespace FSUIManagement.ViewModel
{
  public class FSSettingsModel : ViewModelBase
  {
    Visibility _errorVisibility = Visibility.Collapsed;
    public Visibility ErrorVisibility
    {
      get
      {
        return _errorVisibility;
      }
      set
      {
        _errorVisibility = value;
        // Raised on every set, even when the value is unchanged.
        OnPropertyChanged("ErrorVisibility");
      }
    }
  }
}
