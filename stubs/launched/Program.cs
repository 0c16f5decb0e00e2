// Stand-in for the programs the launcher (004) starts that the tree does not hold: Workbench, Object Builder,
// Terrain Builder, Terrain Processor, the economy editor, BankRev, the DS utilities, the installer (for
// /binMakeRules) and cmd. The build lays this one program into install/ under each of their names (see the
// .csproj); it records its working folder and arguments in <name>.log beside itself and exits 0.
// As the installer (_Deploy/Installer.exe) with /binMakeRules it also writes the ruleset that 017 registers,
// <install>/BinMake/binMakeRules.txt, from the converters it finds installed: one line a source extension,
// <source extension> <target extension> "<converter>" <arguments> (%1 the source, %2 the target); with no
// converter installed it writes nothing and exits 1.
using System;
using System.IO;
using System.Linq;
using System.Reflection;

static class Program {
    // Where the suite installs each converter, what it reads and writes, and its arguments.
    static readonly string[][] Converters = {
        new[] { "tga png jpg", "paa", "ImageToPAA/ImageToPAA.exe", "\"%1\"" },
        new[] { "cpp", "bin", "CfgConvert/CfgConvert.exe", "-bin -dst \"%2\" \"%1\"" },
        new[] { "wav", "wss", "Audio/WAVToWSS.exe", "\"%1\"" },
        new[] { "wav", "lip", "WAVToLIP/WAVToLIP.exe", "\"%1\"" },
    };

    static int Main(string[] args) {
        var self = Assembly.GetEntryAssembly().Location;
        File.AppendAllText(Path.ChangeExtension(self, ".log"), Environment.CurrentDirectory + "|" + string.Join(" ", args) + Environment.NewLine);
        return Path.GetFileName(self) == "Installer.exe" && args.Contains("/binMakeRules") ? BinMakeRules(Path.GetDirectoryName(Path.GetDirectoryName(self))) : 0;
    }

    static int BinMakeRules(string root) {
        var rules = (from c in Converters let exe = Path.GetFullPath(Path.Combine(root, c[2])) where File.Exists(exe)
                     from source in c[0].Split(' ') select $"{source} {c[1]} \"{exe}\" {c[3]}").ToArray();
        if (rules.Length == 0) {
            Console.Error.WriteLine("No converter installed under " + root);
            return 1;
        }
        var file = Path.Combine(root, "BinMake", "binMakeRules.txt");
        Directory.CreateDirectory(Path.GetDirectoryName(file));
        File.WriteAllLines(file, rules);
        Console.WriteLine($"{rules.Length} rules written to {file}");
        return 0;
    }
}
