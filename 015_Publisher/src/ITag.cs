/*
 * A tag with a name, a display name and a description.
 */
namespace Publisher
{
    public interface ITag
    {
        string Name { get; }
        string DisplayName { get; }
        string Description { get; }
    }
}
