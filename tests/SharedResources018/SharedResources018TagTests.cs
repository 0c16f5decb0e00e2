/*
 * Checks TagFactory's fixed tag data. It verifies the group names and their order, and that
 * GetAllTags returns the group tags in group order followed by the addon and mod tag names. It
 * also checks display names and which item types a group applies to.
 */
using System.Linq;
using SharedResources;
using Xunit;

namespace Tests.SharedResources018
{
    public class SharedResources018TagTests
    {
        [Fact]
        public void AllTagsListGroupTagsInOrderThenTheDefaultTags()
        {
            var groups = TagFactory.GetGroups().ToList();
            Assert.Equal(new[] { "Mod Type", "Mod Target" }, groups.Select(g => g.GroupName));

            var all = TagFactory.GetAllTags();
            var expected = groups.SelectMany(g => g.Tags.Select(t => t.Name))
                .Concat(new[] { TagNames.AddonTagName, TagNames.ModTagName }).ToList();
            Assert.Equal(expected, all);
            Assert.Equal("Animation", all.First());
            Assert.Contains("Server", all);
            // The default tags are not one of the groups.
            Assert.DoesNotContain(groups.SelectMany(g => g.Tags), t => t.Name == TagNames.AddonTagName);
        }

        [Fact]
        public void DisplayNameFallsBackToTheNameUnlessGiven()
        {
            // Single requires the "Mod Target" group to hold exactly one tag.
            var server = TagFactory.GetGroups().Single(g => g.GroupName == "Mod Target").Tags.Single();
            Assert.Equal("Server", server.Name);
            Assert.Equal("Server-side mod", server.DisplayName);

            var sound = TagFactory.GetGroups().First().Tags.Single(t => t.Name == "Sound");
            // Sound has no display name of its own, so its name is returned.
            Assert.Equal("Sound", sound.DisplayName);
        }

        [Fact]
        public void GroupAppliesToItsItemTypesOrToAllWhenNoneGiven()
        {
            Assert.True(TagFactory.GetDefaultTags().IsApplicable(DayZWorkshopItemType.Mod));
            // The default tags apply to Mod but not to Unknown, so their item-type list leaves
            // Unknown out.
            Assert.False(TagFactory.GetDefaultTags().IsApplicable(DayZWorkshopItemType.Unknown));
            // A group built from a name alone applies to Unknown as well.
            Assert.True(new TagGroup("any").IsApplicable(DayZWorkshopItemType.Unknown));
        }
    }
}
