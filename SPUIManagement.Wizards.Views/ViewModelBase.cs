/*
 * Raises PropertyChanged for a property name; when the name is omitted, CallerMemberName fills in
 * the calling member.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
namespace SPUIManagement.Wizards.Views
{
    public class ViewModelBase : System.ComponentModel.INotifyPropertyChanged
    {
        // Event handler
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        // Report to the event handler 
        public void OnPropertyChanged([CallerMemberName]
            string propertyName = null)
        {
            // Any exception thrown by a handler is swallowed here and never reaches the setter
            // that raised the event.
            try
            {
                // Copying the delegate first means a handler removed between the null check and
                // the call cannot cause a null invocation.
                PropertyChangedEventHandler handler = PropertyChanged;
                if (handler != null)
                {
                    handler(this, new PropertyChangedEventArgs(propertyName));
                }
            }
            catch (Exception)
            {
            }
        }
    }
}
