// Stand-in for the suite's work drive tool (workdrive.exe), which mounts the project drive and installs the
// 3D viewer into it on Windows. Here it records each command it is given in workdrive.log beside it and
// answers as the callers expect: 0 for a command it knows, 1 for any other.
using System;
using System.IO;
using System.Linq;

static class Program {
    static readonly string[] Commands = { "/installBuldozer", "/uninstallBuldozer", "/mount", "/dismount", "/extract", "/linkFolders",
        "/ExtractGameData", "/purgeGameData" };

    static int Main(string[] args) {
        var line = string.Join(" ", args);
        Console.WriteLine("workdrive " + line);
        // Started by a path with backslashes, the exe's own folder is found from its location with them mapped.
        var folder = Path.GetDirectoryName(typeof(Program).Assembly.Location.Replace('\\', Path.DirectorySeparatorChar));
        File.AppendAllText(Path.Combine(folder, "workdrive.log"), line + Environment.NewLine);
        return args.Any(a => Commands.Contains(a, StringComparer.OrdinalIgnoreCase)) ? 0 : 1;
    }
}
