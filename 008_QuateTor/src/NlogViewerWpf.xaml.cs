/*
 * Wraps a delegate and an optional predicate as a WPF ICommand nested inside the WPF viewer
 * control. Execution passes the command parameter straight to the delegate, and availability is
 * re-queried whenever WPF's CommandManager suggests it.
 */
using QuateTor.My.Resources;
using NLog;
using NLog.Common;
using NLog.Config;
using NLog.Layouts;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace QuateTor
{
    /// <summary>
    /// Interaktionslogik für NlogViewerWpf.xaml
    /// </summary>

    #region VIEW_MODEL
    public partial class NlogViewerWpf : UserControl, System.Windows.Markup.IComponentConnector
    {
        [Serializable]
        public partial class RelayCommand : ICommand
        {
            #region Konstruktoren

            public RelayCommand(Action<object> execute) : this(execute, null)
            {

            }

            /// <summary>
            /// A null execute delegate is rejected here so Execute can call it without a check; a
            /// null predicate is allowed.
            /// </summary>
            public RelayCommand(Action<object> execute, Predicate<object> canExecute)
            {
                if (execute == null)
                {
                    throw new ArgumentNullException("execute");
                }

                _execute = execute;
                _canExecute = canExecute;

            }
            #endregion

            #region ICommand Member
            [System.Diagnostics.DebuggerStepThrough()]
            public bool CanExecute(object parameter)
            {
                // Without a predicate the command is always available.
                return _canExecute == null ? true : _canExecute(parameter);
            }

            public event EventHandler CanExecuteChanged
            {
                add
                {
                    
                    // Handlers go onto CommandManager's static RequerySuggested event, so WPF
                    // triggers the re-query itself and nothing here raises it.
                    CommandManager.RequerySuggested += value;
                }
                remove
                {
                    CommandManager.RequerySuggested -= value;
                }
            }

            private void raise_CanExecuteChanged(object sender, EventArgs e)
            {
                this.CanExecute(sender);
            }
            
            public void Execute(object parameter)
            {
                _execute(parameter);
            }
            #endregion
        }
    }
    #endregion
}
