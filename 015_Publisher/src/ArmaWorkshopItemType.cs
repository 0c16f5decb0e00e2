/*
 * Names the kinds of workshop item handled here, with Unknown as a separate member.
 */
namespace Publisher
{
    public enum ArmaWorkshopItemType
    {
        Mod,
        Campaign,
        Scenario,
        Composition,
        Unknown,
    }
}
