using System;
using System.Windows.Input;

namespace SharedResources
{
	/// <summary>
	/// Use when command action takes a parameter, this can be used to call the action in the code behind
	/// regardless of the control the command is bound to (<see cref="System.Windows.Controls.Button"/> supports commands, for example, where as <see cref="System.Windows.Controls.Border"/> does not)
	/// </summary>
	/// <typeparam name="T">Type of the parameter the action requires</typeparam>
	public  class ParameterCommand<T> : ICommand
	{
		#region Private Fields

		private readonly Action<T> _action;
		public event EventHandler CanExecuteChanged;

		#endregion

		#region Constructors

		public ParameterCommand(Action<T> a)
		{
			if (a == null)
			{
				throw new ArgumentNullException("a");
			}
			_action = a;
		}

		#endregion

		#region Implementation of ICommand

		/// <summary>
		/// Null is never a T, so a null or wrongly typed parameter disables the command.
		/// </summary>
		public bool CanExecute(object parameter)
		{
			return parameter is T;
		}

		public void Execute(object parameter)
		{
			// A parameter that is not a T is silently ignored rather than thrown on.
			if (CanExecute(parameter))
			{
				_action((T)parameter);
			}
		}

		#endregion
	}
}
