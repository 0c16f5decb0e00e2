// Stand-in for the programs the launcher (004) starts that the tree does not hold: Workbench, Object Builder,
// Terrain Builder, Terrain Processor, the economy editor, BankRev, the DS utilities, the installer (for
// /binMakeRules) and cmd. The build lays this one program into install/ under each of their names (see the
// .csproj); it records its working folder and arguments in <name>.log beside itself and exits 0.
using System;
using System.IO;
using System.Reflection;

static class Program {
    static int Main(string[] args) {
        File.AppendAllText(Path.ChangeExtension(Assembly.GetEntryAssembly().Location, ".log"), Environment.CurrentDirectory + "|" + string.Join(" ", args) + Environment.NewLine);
        return 0;
    }
}
