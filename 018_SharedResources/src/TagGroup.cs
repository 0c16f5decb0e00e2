/*
 * Holds a named group of tags and the item types it applies to; an empty type list means it
 * applies to every type.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace SharedResources
{
    public class TagGroup : ITagGroup
    {
        public TagGroup(string name, params DayZWorkshopItemType[] itemTypes)
        {
            GroupName = name;
            ApplicableForItemTypes = itemTypes;
        }

        public string GroupName { get; set; }
        public IEnumerable<DayZWorkshopItemType> ApplicableForItemTypes { get; internal set; }
        public IEnumerable<ITag> Tags { get; internal set; }

        /// <summary>
        /// A group built with only Mod returns false for Unknown, while one built with no types
        /// returns true for both.
        /// </summary>
        public bool IsApplicable(DayZWorkshopItemType itemType)
        {
            return !ApplicableForItemTypes.Any() || ApplicableForItemTypes.Contains(itemType);
        }
    }
}
