/*
 * A named group of tags that states which item types it applies to.
 */
using System.Collections.Generic;

namespace Publisher
{
    public interface ITagGroup
    {
        string GroupName { get; }
        IEnumerable<ITag> Tags { get; }
        bool IsApplicable(ArmaWorkshopItemType itemType);
    }
}
