using System.Reflection;
using System.Runtime.CompilerServices;

[assembly: AssemblyTitle("Addon Builder")]
[assembly: AssemblyVersion("1.0.0.0")]
[assembly: AssemblyFileVersion("1.0.0.0")]
// log4net reads its configuration (the <log4net> section of AddonBuilder.exe.config) on the first logger.
[assembly: log4net.Config.XmlConfigurator]
[assembly: InternalsVisibleTo("Tests")]
