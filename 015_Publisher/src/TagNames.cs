/*
 * Holds tag names as compile-time constants, so callers compare and send identical strings.
 */
namespace Publisher
{
    public static class TagNames
    {
        public const string AddonTagName = "Addon";
        public const string ScenarioTagName = "Scenario";
        public const string ModTagName = "Mod";
        public const string CampaignTagName = "Campaign";
        public const string CompositionTagName = "Composition";
        /// <summary>
        /// These two tag values contain a space.
        /// </summary>
        public const string TagReviewTagName = "Tag Review";
        public const string ContentReviewTagName = "Content Review";
    }
}
