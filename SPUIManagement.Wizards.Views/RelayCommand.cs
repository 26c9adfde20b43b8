/*
 * Wraps an execute delegate and an optional can-execute predicate as an ICommand for WPF binding.
 * With no predicate, CanExecute is always true, and Execute passes the parameter on unchanged.
 */
using System;
using System.Windows.Input;
namespace SPUIManagement.Wizards.Views
{
    // Reference : http://msdn.microsoft.com/en-us/magazine/dd419663.aspx
    public class RelayCommand : ICommand
    {
        #region Fields

        readonly Action<object> _execute;
        readonly Predicate<object> _canExecute;

        #endregion // Fields

        #region Constructors

        // Command constructors
        public RelayCommand(Action<object> execute) : this(execute, null) { }
        /// <summary>
        /// Rejects a null execute delegate at construction, so Execute needs no null check.
        /// </summary>
        public RelayCommand(Action<object> execute, Predicate<object> canExecute)
        {
            if (execute == null)
                throw new ArgumentNullException("execute");
            _execute = execute;
            _canExecute = canExecute;
        }

        #endregion // Constructors

        #region ICommand Members

        // Can execution is defined 
        public bool CanExecute(object parameter)
        {
            return _canExecute == null ? true : _canExecute(parameter);
        }

        // gets the event handler
        public event EventHandler CanExecuteChanged
        {
            // Handlers attach to CommandManager.RequerySuggested, so WPF re-queries CanExecute on
            // its own triggers and the class needs no method to raise the event.
            add { CommandManager.RequerySuggested += value; }
            remove { CommandManager.RequerySuggested -= value; }
        }

        // execute the View model method
        public void Execute(object parameter)
        {
            _execute(parameter);
        }

        #endregion // ICommand Members
    }
}
