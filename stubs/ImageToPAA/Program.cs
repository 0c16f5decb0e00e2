// Stand-in for the suite's texture converter (ImageToPAA.exe), which turns a .tga/.png/.jpg into the game's .paa
// texture format. Here it takes the source path and writes <source folder>\<name>.paa: a "PAA stand-in" line with
// the source's name and size, then the source's bytes. A missing or unreadable source exits 1 and writes nothing.
using System;
using System.IO;
using System.Text;

static class Program {
    static int Main(string[] args) {
        if (args.Length < 1 || !File.Exists(args[0])) {
            Console.Error.WriteLine("ImageToPAA: missing input " + (args.Length > 0 ? args[0] : ""));
            return 1;
        }
        var source = Path.GetFullPath(args[0]);
        var bytes = File.ReadAllBytes(source);
        var target = Path.Combine(Path.GetDirectoryName(source), Path.GetFileNameWithoutExtension(source) + ".paa");
        using (var output = File.Create(target)) {
            var head = Encoding.ASCII.GetBytes($"PAA stand-in {Path.GetFileName(source)} {bytes.Length}\n");
            output.Write(head, 0, head.Length);
            output.Write(bytes, 0, bytes.Length);
        }
        return 0;
    }
}
