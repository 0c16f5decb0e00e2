/*
 * Returns every file named PboConfigFilename anywhere below dir, collected eagerly into an array
 * before returning.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace AddonBuilder.Tasks {
    class CfgTaskUtils {

        public static IEnumerable<string> FindConfigs(string dir) {
            return Directory.EnumerateFiles(dir, Utils.SharedConstants.PboConfigFilename, SearchOption.AllDirectories).ToArray();
        }
    }
}
