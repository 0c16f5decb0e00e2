/*
 * Maps a package value to the addon folder under the install directory, ending in a backslash;
 * checkSum joins this to the install path.
 */
namespace arma3_utils
{
    class @params
    {
        private static void Init(string[] args)
        {
        }
        static public string installSubDir(arma3Packages type)
        {
            switch (type)
            {
                case arma3Packages.Vanilla:
                    return "Addons\\";
                case arma3Packages.DLC_Zeus:
                    return "Curator\\Addons\\";
                case arma3Packages.DLC_Kart:
                    return "Kart\\Addons\\";
                case arma3Packages.DLC_Heli:
                    return "Heli\\Addons\\";
                case arma3Packages.DLC_Mark:
                    return "Mark\\Addons\\";
                case arma3Packages.Exp:
                    return "Exp\\Addons\\";
                // All, and any value not listed, gives an empty string, which leaves callers with
                // the install directory itself.
                default:
                    return "";
            }
        }
    }
}
