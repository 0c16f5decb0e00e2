/*
 * Wraps a parameterless Action as a WPF command that can always execute; both Execute overloads
 * ignore any parameter and run the action, which the constructor requires to be non-null.
 */
using System;
using System.Windows.Input;

namespace SharedResources
{
	public class Command : ICommand
	{
		#region

		public Action Action { get; private set; }

		public Command(Action a)
		{
			if (a == null)
			{
				throw new ArgumentNullException("a");
			}
			Action = a;
		}

		#endregion

		#region Implementation of ICommand

		public bool CanExecute(object parameter)
		{
			return true;
		}

		public event EventHandler CanExecuteChanged;

		public void Execute()
		{
			Execute(null);
		}

		public void Execute(object parameter)
		{
			Action.Invoke();
		}

		#endregion Implementation of ICommand
	}
}
