// Stand-in for CfgConvert, the tools' config converter, as the addon builder calls it:
//   CfgConvert -txt -dst <text out> <config in>    writes the config as text
//   CfgConvert -bin -dst <binary out> <text in>    writes the binary config
// The binary form here is the stand-in's own: "\0CfB" then the UTF-8 text, deflated; -txt reads it back.
// A missing input or a bad argument writes to the error output and exits 1.
using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Text;

static class Program {
    static readonly byte[] Magic = { 0, (byte)'C', (byte)'f', (byte)'B' };

    static int Main(string[] args) {
        int dst = Array.IndexOf(args, "-dst");
        bool toText = args.Contains("-txt"), toBin = args.Contains("-bin");
        if (toText == toBin || dst < 0 || dst + 2 >= args.Length) {
            Console.Error.WriteLine("usage: CfgConvert -txt|-bin -dst <destination> <source>");
            return 1;
        }
        string output = args[dst + 1], input = args[args.Length - 1];
        if (!File.Exists(input)) {
            Console.Error.WriteLine("Cannot open file " + input);
            return 1;
        }
        var bytes = File.ReadAllBytes(input);
        bool isBinary = bytes.Length >= 4 && bytes.Take(4).SequenceEqual(Magic);
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(output)));
        if (toText) {
            File.WriteAllText(output, isBinary ? Unpack(bytes) : new UTF8Encoding(false).GetString(bytes).TrimStart('\uFEFF'));
        } else {
            if (isBinary) { File.WriteAllBytes(output, bytes); return 0; }
            using (var file = File.Create(output)) {
                file.Write(Magic, 0, Magic.Length);
                using (var deflate = new DeflateStream(file, CompressionMode.Compress)) deflate.Write(bytes, 0, bytes.Length);
            }
        }
        Console.WriteLine("Converted " + input + " -> " + output);
        return 0;
    }

    static string Unpack(byte[] bytes) {
        using (var deflate = new DeflateStream(new MemoryStream(bytes, 4, bytes.Length - 4), CompressionMode.Decompress))
        using (var reader = new StreamReader(deflate, Encoding.UTF8)) return reader.ReadToEnd();
    }
}
