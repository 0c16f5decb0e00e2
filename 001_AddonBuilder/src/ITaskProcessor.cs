/*
 * Contract for a task that runs to a T result and accepts cancel requests.
 */
namespace AddonBuilder
{
    public interface ITaskProcessor<T>
    {
        T Run();
        void CancelAsync();
    }
}
