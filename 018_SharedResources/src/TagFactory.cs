/*
 * Builds a fixed set of workshop tag groups and a separate default group, and exposes them through
 * static accessors. GetAllTags flattens both into one list of tag names. Both static fields are
 * filled once, when the class is first used. Groups, however, holds a lazy iterator, so each
 * enumeration reruns CreateGroups and yields fresh TagGroup objects.
 */
using System;
using System.Collections.Generic;

namespace SharedResources
{
    public static class TagFactory
    {
        /// <summary>
        /// CreateGroups uses yield return, so this field stores the unexecuted sequence rather than
        /// a list. Two enumerations produce different group instances, and changes made to one are
        /// not seen in the next.
        /// </summary>
        private static readonly IEnumerable<ITagGroup> Groups = CreateGroups();
        private static readonly ITagGroup DefaultTags = CreateDefaultTags();

        public static IEnumerable<ITagGroup> GetGroups()
        {
            return Groups;
        }

        public static ITagGroup GetDefaultTags()
        {
            return DefaultTags;
        }

        /// <summary>
        /// Collects names in a fixed order: each group's tags from GetGroups first, then the
        /// default tags, with no duplicate removal. With the current data that gives the eleven
        /// mod-type names, then Server, then Addon and Mod, 14 in all.
        /// </summary>
        public static List<string> GetAllTags()
        {
            List<string> tags = new List<string>();
            
            foreach (ITagGroup group in GetGroups())
            {
                foreach (ITag tag in group.Tags)
                {
                    tags.Add(tag.Name);
                }
            }

            foreach (ITag tag in GetDefaultTags().Tags)
            {
                tags.Add(tag.Name);
            }

            return tags;
        }

        private static ITagGroup CreateDefaultTags()
        {
            return new TagGroup("Mod Type", DayZWorkshopItemType.Mod)
            {
                Tags = new List<ITag>
                {
                    new Tag(TagNames.AddonTagName, ""),
                    new Tag(TagNames.ModTagName, ""),
                }
            };
        }
        /// <summary>
        /// Each block builds one group and yields it, so enumeration produces exactly two groups.
        /// The first shares the name "Mod Type" with the default group but holds different tags.
        /// </summary>
        private static IEnumerable<ITagGroup> CreateGroups()
        {
            {
                TagGroup modTypeGroup = new TagGroup("Mod Type", DayZWorkshopItemType.Mod)
                {
                    Tags = new List<ITag>
                    {
                        new Tag("Animation", ""),
                        new Tag("Character", ""),
                        new Tag("Economy", ""),
                        new Tag("Environment", ""),
                        new Tag("Equipment", ""),
                        new Tag("Mechanics", ""),
                        new Tag("Sound", ""),
                        new Tag("Props", ""),
                        new Tag("Terrain", ""),
                        new Tag("Vehicle", ""),
                        new Tag("Weapon", ""),
                    }
                };

                yield return modTypeGroup;
            }

            {
                TagGroup modTargetGroup = new TagGroup("Mod Target", DayZWorkshopItemType.Mod)
                {
                    Tags = new List<ITag>
                    {
                        new Tag("Server", "Server-side mod", ""),                        
                    }
                };

                yield return modTargetGroup;
            }
        }
    }

    /// <summary>
    /// Category identifiers, visible only inside this assembly.
    /// </summary>
    internal static class TagCatogories
    {
        internal const string ScenarioMap = "ScenarioMap";
        internal const string ScenarioType = "ScenarioType";
        internal const string ScenarioGameplay = "ScenarioGameplay";
    }

    /// <summary>
    /// AddonTagName and ModTagName supply the two tags of the default group built in
    /// CreateDefaultTags.
    /// </summary>
    public static class TagNames
    {
        public const string AddonTagName = "Addon";
        public const string ScenarioTagName = "Scenario";
        public const string ModTagName = "Mod";
        public const string CampaignTagName = "Campaign";
        public const string TagReviewTagName = "Tag Review";
        public const string ContentReviewTagName = "Content Review";
    }

    public enum DayZWorkshopItemType
    {
        Mod,
        Unknown,
    }
}
