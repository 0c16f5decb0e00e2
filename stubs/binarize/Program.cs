// Stand-in for Binarize, the tools' converter of models, worlds and textures, as the addon builder calls it:
//   binarize [-noLogs] [-option=value ...] -exclude=<exclude.lst> <source folder> <destination folder>
//       copies the addon's files into the destination in the same layout, leaving out config.cpp (the
//       builder converts configs itself), textures.lst and the files that match the patterns of the exclude
//       list; a .tga/.png texture is taken only when textures.lst names it, and is written as .paa;
//   binarize -texheader [-option=value ...] <folder> <destination folder>
//       writes texHeaders.bin, the list of the folder's .paa/.pac textures with their sizes, into the
//       destination; with no texture it writes nothing.
// The files are copied as they are: the stand-in does not convert them. A missing source folder writes to
// the error output and exits 1.
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

static class Program {
    static int Main(string[] args) {
        var paths = args.Where(a => !a.StartsWith("-")).ToArray();
        if (paths.Length != 2) {
            Console.Error.WriteLine("usage: binarize [options] <source> <destination>");
            return 1;
        }
        string source = Path.GetFullPath(paths[0]).TrimEnd(Path.DirectorySeparatorChar), dest = Path.GetFullPath(paths[1]);
        if (!Directory.Exists(source)) {
            Console.Error.WriteLine("Source folder not found: " + source);
            return 1;
        }
        bool logs = !args.Contains("-noLogs");
        var files = Directory.GetFiles(source, "*", SearchOption.AllDirectories).Select(f => f.Substring(source.Length + 1)).ToArray();
        Directory.CreateDirectory(dest);
        if (args.Contains("-texheader")) {
            var textures = files.Where(f => f.EndsWith(".paa", StringComparison.OrdinalIgnoreCase) || f.EndsWith(".pac", StringComparison.OrdinalIgnoreCase)).ToArray();
            if (textures.Length == 0) return 0;
            using (var writer = new BinaryWriter(File.Create(Path.Combine(dest, "texHeaders.bin")), Encoding.UTF8)) {
                writer.Write(textures.Length);
                foreach (var t in textures) {
                    writer.Write(t.Replace('/', '\\'));
                    writer.Write(new FileInfo(Path.Combine(source, t)).Length);
                }
            }
            if (logs) Console.WriteLine("Texture headers: " + textures.Length);
            return 0;
        }
        var exclude = Option(args, "-exclude");
        var patterns = exclude != null && File.Exists(exclude)
            ? File.ReadAllText(exclude).Split(new[] { ';', ',', '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries).Select(p => p.Trim()).Where(p => p.Length > 0).ToArray()
            : new string[0];
        var lst = Path.Combine(source, "textures.lst");
        var listed = File.Exists(lst) ? File.ReadAllLines(lst).Select(l => l.Trim().Replace('\\', '/')).ToArray() : new string[0];
        foreach (var file in files) {
            var name = Path.GetFileName(file);
            if (name.Equals("config.cpp", StringComparison.OrdinalIgnoreCase) || name.Equals("textures.lst", StringComparison.OrdinalIgnoreCase) ||
                patterns.Any(p => Matches(name, p))) continue;
            var target = Path.Combine(dest, file);
            if (Matches(name, "*.tga") || Matches(name, "*.png")) {
                if (!listed.Any(l => l.Length > 0 && (file.Replace('\\', '/').EndsWith(l, StringComparison.OrdinalIgnoreCase) || l.EndsWith(file.Replace('\\', '/'), StringComparison.OrdinalIgnoreCase)))) continue;
                target = Path.ChangeExtension(target, ".paa");
            }
            if (target == Path.Combine(source, file)) continue;
            Directory.CreateDirectory(Path.GetDirectoryName(target));
            File.Copy(Path.Combine(source, file), target, true);
            if (logs) Console.WriteLine("Binarizing " + file);
        }
        return 0;
    }

    static string Option(string[] args, string name) {
        var arg = args.FirstOrDefault(a => a.StartsWith(name + "=", StringComparison.OrdinalIgnoreCase));
        return arg?.Substring(name.Length + 1).Trim('"');
    }

    static bool Matches(string name, string pattern) {
        return Regex.IsMatch(name, "^" + Regex.Escape(pattern).Replace(@"\*", ".*").Replace(@"\?", ".") + "$", RegexOptions.IgnoreCase);
    }
}
