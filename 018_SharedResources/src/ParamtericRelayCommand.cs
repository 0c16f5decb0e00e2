using System;
using System.Windows.Input;

namespace SharedResources
{
	/// <summary>
	/// Command taking a typed parameter, with an optional predicate deciding whether it can execute.
	/// Call <see cref="Update"/> to have bound controls re-query <see cref="CanExecute"/>.
	/// </summary>
	/// <typeparam name="T">Type of the parameter the action requires</typeparam>
	public class ParamtericRelayCommand<T> : IUpdateableCommand, ICommand
	{
		#region Private Fields

		private readonly Action<T> _execute;
		private readonly Predicate<T> _canExecute;

		public event EventHandler CanExecuteChanged;

		#endregion

		#region Constructors

		public ParamtericRelayCommand(Action<T> execute, Predicate<T> canExecute = null)
		{
			if (execute == null)
			{
				throw new ArgumentNullException("execute");
			}
			_execute = execute;
			// Without a predicate the command is always enabled.
			_canExecute = canExecute ?? (t => true);
		}

		#endregion

		#region Implementation of ICommand

		public bool CanExecute(object parameter)
		{
			// The parameter must be a T, or null for a reference type; anything else makes the
			// cast throw, here and in Execute.
			return _canExecute((T)parameter);
		}

		public void Execute(object parameter)
		{
			_execute((T)parameter);
		}

		#endregion

		/// <summary>
		/// Raises CanExecuteChanged synchronously on the calling thread so bound controls re-query
		/// CanExecute.
		/// </summary>
		public void Update()
		{
			OnCanExecuteChanged();
		}

		protected virtual void OnCanExecuteChanged()
		{
			var h = CanExecuteChanged;
			if (h != null)
			{
				h(this, EventArgs.Empty);
			}
		}
	}
}
