/*
 * Tag whose three text properties are set by its constructors and are read-only outside the class.
 */
namespace SharedResources
{
    public class Tag : ITag
    {
        public string Name { get; private set; }
        public string DisplayName { get; private set; }
        public string Description { get; private set; }

        public Tag(string name, string displayName, string description)
        {
            Name = name;
            DisplayName = displayName;
            Description = description;
        }

        /// <summary>
        /// Reuses the name as the display name, so Tag("Sound", "") shows as "Sound".
        /// </summary>
        public Tag(string name, string description) : this(name, name, description)
        {
        }
    }
}
