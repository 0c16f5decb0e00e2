/*
 * Build-step contract run with an untyped state object; covariant, so results can be upcast.
 */
namespace AddonBuilder.Tasks
{
    public interface IBuildTask<out T>
    {
        T Execute(object state);
        void CancelAsync();
    }
}
