/*
 * Describes one tag by its key name, display label and description.
 */
namespace SharedResources
{
    public interface ITag
    {
        string Name { get; }
        string DisplayName { get; }
        string Description { get; }
    }
}
