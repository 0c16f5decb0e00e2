using System.Windows.Input;

namespace SharedResources
{
    /// <summary>
    /// A command that can be told to have its bound controls query CanExecute again.
    /// </summary>
    public interface IUpdateableCommand : ICommand
    {
        void Update();
    }
}
