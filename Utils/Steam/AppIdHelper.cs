using System;
using System.Globalization;
using System.IO;

namespace Utils.Steam
{
    /// <summary>
    /// Makes the Steam API of this program start under an app id: the API reads it from
    /// steam_appid.txt in the program's folder when the program is not started by the Steam client.
    /// </summary>
    public class AppIdHelper
    {
        public const string AppIdFileName = "steam_appid.txt";

        public uint AppId { get; private set; }

        /// <summary>
        /// Takes the app id and writes it to steam_appid.txt beside the program, unless the file
        /// already holds it. A folder that cannot be written is left as it is.
        /// </summary>
        public void Load(uint appId)
        {
            AppId = appId;
            var path = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, AppIdFileName);
            var text = appId.ToString(CultureInfo.InvariantCulture);
            try
            {
                if (!File.Exists(path) || File.ReadAllText(path).Trim() != text)
                {
                    File.WriteAllText(path, text);
                }
            }
            catch (IOException)
            {
            }
            catch (UnauthorizedAccessException)
            {
            }
        }
    }
}
