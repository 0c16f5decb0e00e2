/*
 * A static constructor fills the public string fields in by reflection. Each public static string
 * field that is still null or empty gets its own name as its value, so TagTooltipKeys.Scenario
 * equals "Scenario". The keys therefore follow renames automatically, and a new key only needs a
 * new field name in one of the lists.
 */
using System.Linq;
using System.Reflection;

namespace Publisher
{
    /// <summary>
    /// Static keys for use with UI
    /// </summary>
    static class TagTooltipKeys
    {
        // Game Type
        public static readonly string Scenario, Dependency, Singleplayer, Multiplayer, Infantry, Vehicles, Air, Water, Stratis, Altis, OtherMap, Zeus;

        // Category
        public static readonly string Addon, Mod, Coop, Persistent, PvP, FiringDrill, TimeTrial, Server, Terrain, Sound, Mechanics, Animation, Equipment, Character, Weapon, Campaign, Structure, Plane, Boat, Helicopter, Tracked, Wheeled, Collection;

        // DLC
        public static readonly string KartsDLC, MarksmanDLC, HelicoptersDLC, VR;

        static TagTooltipKeys()
        {
            foreach (var field in
                from f in typeof (TagTooltipKeys).GetFields(BindingFlags.Static | BindingFlags.Public)
                where f.FieldType == typeof (string)
                select f)
            {
                // None of the fields has an initializer, so every one starts as null and is
                // replaced.
                if (string.IsNullOrEmpty((string) field.GetValue(null)))
                {
                    field.SetValue(null, field.Name);
                }
            }
        }
    }
}
