/*
 * Wraps delegates as a WPF ICommand. Execute calls the stored action with the command parameter,
 * and CanExecute asks the optional predicate, treating a missing predicate as enabled.
 */
using System;
using System.Windows.Input;

namespace FSUIManagement.Wizard.Pages
{
    public class RelayCommand : ICommand
    {

        #region Fields

        readonly Action<object> _execute;
        readonly Predicate<object> _canExecute;

        #endregion // Fields

        #region Constructors

        public RelayCommand(Action<object> execute) : this(execute, null)
        {

        }
        public RelayCommand(Action<object> execute, Predicate<object> canExecute)
        {
            // A null execute throws ArgumentNullException before any field is set; canExecute may
            // be null.
            if (execute == null)
            {
                throw new ArgumentNullException(XamlGeneratedNamespace.v.kx());
            }
            _execute = execute;
            _canExecute = canExecute;
        }

        #endregion // Constructors

        #region ICommand Members

        public bool CanExecute(object parameter)
        {
            return _canExecute == null ? true : _canExecute(parameter);
        }

        public event EventHandler CanExecuteChanged
        {
            // Subscriptions are forwarded to CommandManager.RequerySuggested, so WPF asks
            // CanExecute again after input or focus changes without this class raising the event
            // itself.
            add { CommandManager.RequerySuggested += value; }
            remove { CommandManager.RequerySuggested -= value; }
        }

        public void Execute(object parameter)
        {
            _execute(parameter);
        }

        #endregion // ICommand Members
    }
}
