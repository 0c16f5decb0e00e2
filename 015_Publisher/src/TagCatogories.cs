/*
 * Internal string constants naming three scenario tag categories: map, type and gameplay.
 */
namespace Publisher
{
    static class TagCatogories
    {
        internal const string ScenarioMap = "ScenarioMap";
        internal const string ScenarioType = "ScenarioType";
        internal const string ScenarioGameplay = "ScenarioGameplay";
    }
}
