using System;
using System.Linq;
using System.Runtime.CompilerServices;
using LibCommon.Extension_methods;
using static LibCommon.Logger;

[assembly: InternalsVisibleTo("Tests")]

namespace DayzToolsInstaller
{
    internal static class Program
    {
        /// <summary>True installs Workbench into the game folder; /uninstall makes it false: remove only.</summary>
        internal static bool Install = true;

        /// <summary>0 when done, else the Error.Type that stopped it plus one.</summary>
        internal static int Main(string[] args)
        {
            LibCommon.Main.Init("Installer");
            Install = !args.Any(a => a.Clean() == "/uninstall");
            try
            {
                Workbench.Do();
                return 0;
            }
            catch (Error e)
            {
                return (int) e.Kind + 1;
            }
        }
    }
}
