/*
 * Base class for bindable view models. When no name is passed, the compiler fills in the caller's
 * member name.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace FSUIManagement.Wizard.Pages
{
    public class ViewModelBase : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        public void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            try
            {
                // The delegate is copied to a local first, so a handler removed after the null
                // test cannot cause a null call. Exceptions thrown by handlers are swallowed.
                PropertyChangedEventHandler handler = PropertyChanged;
                if (handler != null)
                {
                    handler(this, new PropertyChangedEventArgs(propertyName));
                }
            }
            catch (Exception ex)
            {
                
            }
        }
    }
}
