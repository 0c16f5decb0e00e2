/*
 * A named collection of tags that reports which workshop item types it fits.
 */
using System.Collections.Generic;

namespace SharedResources
{
    public interface ITagGroup
    {
        string GroupName { get; }
        IEnumerable<ITag> Tags { get; }

        bool IsApplicable(DayZWorkshopItemType itemType);
    }
}
