/*
 * Holds string constants whose values equal their own field names, filled in by reflection when
 * the class is first used. Declaring a new public static readonly string field with no initializer
 * is enough to get a key carrying that same text.
 */
namespace Publisher
{
    using System.Linq;
    using System.Reflection;

    internal static class TagTooltipKeys
    {
        /// <summary>
        /// Runs before any field value can be read. Only public static fields of type string are
        /// visited, so private or non-string members are left as they are.
        /// </summary>
        static TagTooltipKeys()
        {
            var fields = typeof(TagTooltipKeys).GetFields(BindingFlags.Static | BindingFlags.Public).Where(f => f.FieldType == typeof(string));
            foreach (var field in fields)
            {
                var value = (string)field.GetValue(null);
                // Only null or empty values are replaced, so a field with an explicit initializer
                // would keep it. Every field below has none, so Scenario becomes "Scenario", PvP
                // becomes "PvP", and so on.
                if (string.IsNullOrEmpty(value))
                {
                    field.SetValue(null, field.Name);
                }
            }
        }


        /// <summary>
        /// The field names are the values, so renaming a field also changes the string it holds.
        /// </summary>
        public static readonly string Scenario;
        public static readonly string Dependency;
        public static readonly string Singleplayer;
        public static readonly string Multiplayer;
        public static readonly string Infantry;
        public static readonly string Vehicles;
        public static readonly string Air;
        public static readonly string Water;

        public static readonly string Stratis;
        public static readonly string Altis;
        public static readonly string OtherMap;

        public static readonly string Zeus;

        public static readonly string Addon;
        public static readonly string Mod;

        public static readonly string Coop;
        public static readonly string Persistent;
        public static readonly string PvP;
        public static readonly string FiringDrill;
        public static readonly string TimeTrial;

        public static readonly string Server;

        public static readonly string Terrain;
        public static readonly string Sound;
        public static readonly string Mechanics;
        public static readonly string Animation;
        public static readonly string Equipment;
        public static readonly string Character;
        public static readonly string Weapon;
        public static readonly string Campaign;
        public static readonly string Structure;
        public static readonly string Plane;
        public static readonly string Boat;
        public static readonly string Helicopter;
        public static readonly string Tracked;
        public static readonly string Wheeled;

        public static readonly string Collection;

        public static readonly string KartsDLC;
        public static readonly string MarksmanDLC;
        public static readonly string HelicoptersDLC;

        public static readonly string VR;
    }
}
