using System;

namespace SharedResources
{
	/// <summary>
	/// Use when command action takes a parameter, this can be used to call the action in the code behind
	/// regardless of the control the command is bound to (<see cref="System.Windows.Controls.Button"/> supports commands, for example, where as <see cref="System.Windows.Controls.Border"/> does not)
	/// </summary>
	public class ParameterCommand : System.Windows.Input.ICommand
	{
		#region Private Fields

		/// <summary>
		/// The parameter reaches the action unchecked, including null.
		/// </summary>
		private readonly Action<object> _action;

		public event EventHandler CanExecuteChanged;

		#endregion

		#region Constructors

		public ParameterCommand(Action<object> a)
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
		/// Always enabled, whatever the parameter's type.
		/// </summary>
		public bool CanExecute(object parameter)
		{
			return true;
		}

		public void Execute(object parameter)
		{
			_action(parameter);
		}

		#endregion
	}
}
