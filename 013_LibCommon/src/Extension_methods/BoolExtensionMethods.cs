/*
 * Converts a bool to 1 for true and 0 for false.
 */
namespace LibCommon.Extension_methods
{
    public static class BoolExtensionMethods
    {
        public static int BoolToInt(this bool value)
        {
            return (value ? 1 : 0);
        }
    }
}
