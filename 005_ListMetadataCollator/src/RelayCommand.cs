/*
 * Adapts delegates to WPF's ICommand. Execute calls the stored action, and CanExecute calls the
 * optional predicate, treating a missing one as always enabled. CanExecuteChanged is passed
 * through to CommandManager.RequerySuggested, so bound controls re-query on WPF's own triggers.
 * This class never raises the event itself.
 */
using Systems;
using System;
using System.Diagnostics;
using System.Windows.Input;

namespace ListMetadataCollator
{
    public class RelayCommand : ICommand
    {
        readonly Action<object> _execute;
        readonly Predicate<object> _canExecute;

        /// <summary>
        /// Chains to the two-argument constructor with no predicate, so the command is always
        /// enabled.
        /// </summary>
        public RelayCommand(Action<object> execute)
            : this(execute, null)
        {

        }

        public RelayCommand(Action<object> execute, Predicate<object> canExecute)
        {
            // Checked here so Execute never has to test for a null action.
            if (execute == null)
                throw new ArgumentNullException(bp.oj());

            _execute = execute;
            _canExecute = canExecute;
        }

        [DebuggerStepThrough]
        public bool CanExecute(object parameter)
        {
            return _canExecute == null ? true : _canExecute(parameter);
        }

        public event EventHandler CanExecuteChanged
        {
            // Handlers are attached to the static CommandManager event, not to this instance.
            add { CommandManager.RequerySuggested += value; }
            remove { CommandManager.RequerySuggested -= value; }
        }

        public void Execute(object parameter)
        {
            _execute(parameter);
        }

    }
}
