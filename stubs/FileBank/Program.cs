// Stand-in for FileBank, the tools' packer, as the addon builder calls it:
//   FileBank -exclude <exclude.lst> -property <name>=<value> -dst <destination folder> <folder>
// packs the folder's files, less those that match the exclude list's patterns, into
// "<destination folder>/<folder name>.pbo": a header entry holding the properties, one entry per file
// (stored, not compressed), the files' data, then a zero byte and the SHA-1 of everything before it.
// A missing folder or exclude list writes to the error output and exits 1.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;

static class Program {
    static int Main(string[] args) {
        var properties = new List<KeyValuePair<string, string>>();
        string exclude = null, dest = null, folder = null;
        for (int i = 0; i < args.Length; i++) {
            if (args[i] == "-exclude" && i + 1 < args.Length) exclude = args[++i];
            else if (args[i] == "-dst" && i + 1 < args.Length) dest = args[++i];
            else if (args[i] == "-property" && i + 1 < args.Length) {
                var p = args[++i].Split(new[] { '=' }, 2);
                properties.Add(new KeyValuePair<string, string>(p[0], p.Length > 1 ? p[1] : ""));
            } else folder = args[i];
        }
        if (folder == null || dest == null) {
            Console.Error.WriteLine("usage: FileBank [-exclude <file>] [-property name=value] -dst <folder> <folder to pack>");
            return 1;
        }
        folder = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar);
        if (!Directory.Exists(folder)) { Console.Error.WriteLine("Folder not found: " + folder); return 1; }
        if (exclude != null && !File.Exists(exclude)) { Console.Error.WriteLine("Exclude list not found: " + exclude); return 1; }
        var patterns = exclude == null ? new string[0]
            : File.ReadAllText(exclude).Split(new[] { ';', ',', '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries).Select(p => p.Trim()).Where(p => p.Length > 0).ToArray();
        var files = Directory.GetFiles(folder, "*", SearchOption.AllDirectories)
                             .Where(f => !patterns.Any(p => Regex.IsMatch(Path.GetFileName(f), "^" + Regex.Escape(p).Replace(@"\*", ".*").Replace(@"\?", ".") + "$", RegexOptions.IgnoreCase)))
                             .OrderBy(f => f, StringComparer.Ordinal).ToArray();
        Directory.CreateDirectory(dest);
        var pbo = Path.Combine(dest, Path.GetFileName(folder) + ".pbo");
        var body = new MemoryStream();
        using (var w = new BinaryWriter(body, Encoding.ASCII, true)) {
            Entry(w, "", 0x56657273, 0, 0);
            foreach (var p in properties) { Text(w, p.Key); Text(w, p.Value); }
            Text(w, "");
            foreach (var f in files) {
                var time = (uint)(new DateTimeOffset(File.GetLastWriteTimeUtc(f)).ToUnixTimeSeconds());
                Entry(w, f.Substring(folder.Length + 1).Replace('/', '\\'), 0, time, (uint)new FileInfo(f).Length);
            }
            Entry(w, "", 0, 0, 0);
            foreach (var f in files) w.Write(File.ReadAllBytes(f));
            w.Write((byte)0);
        }
        var bytes = body.ToArray();
        using (var sha = SHA1.Create())
        using (var file = File.Create(pbo)) {
            file.Write(bytes, 0, bytes.Length);
            var hash = sha.ComputeHash(bytes, 0, bytes.Length - 1);
            file.Write(hash, 0, hash.Length);
        }
        Console.WriteLine("Packed " + files.Length + " files into " + pbo);
        return 0;
    }

    static void Text(BinaryWriter w, string s) {
        w.Write(Encoding.UTF8.GetBytes(s));
        w.Write((byte)0);
    }

    static void Entry(BinaryWriter w, string name, uint method, uint time, uint size) {
        Text(w, name);
        w.Write(method); w.Write(0u); w.Write(0u); w.Write(time); w.Write(size);
    }
}
