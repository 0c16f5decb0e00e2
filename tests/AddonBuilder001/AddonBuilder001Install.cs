using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;

namespace Tests.AddonBuilder001 {
    /// <summary>
    /// A temporary tools folder laid out as the suite's (AddonBuilder\ with the program, its config and
    /// libraries; Binarize\, CfgConvert\, FileBank\ with exclude.lst, DSSignFile\ with the stand-ins), an
    /// addon project with one addon (config.cpp, a model, a texture), an output and a temp folder.
    /// </summary>
    sealed class AddonBuilder001Install : IDisposable {
        static readonly string Bin = AppDomain.CurrentDomain.BaseDirectory;
        /// <summary>
        /// The compact GUID gives each instance its own root, so two instances never share files.
        /// </summary>
        public readonly string Root = Path.Combine(Path.GetTempPath(), "ab001-" + Guid.NewGuid().ToString("N"));
        public string Tools => Path.Combine(Root, "tools");
        public string Project => Path.Combine(Root, "project");
        public string Addon => Path.Combine(Project, "addons", "myaddon");
        public string Out => Path.Combine(Root, "out");
        public string Temp => Path.Combine(Root, "temp");

        public AddonBuilder001Install() {
            var app = Path.Combine(Tools, "AddonBuilder");
            Directory.CreateDirectory(app);
            // GetFiles yields full paths while the two exe names are bare; Path.Combine returns
            // its second part when that part is rooted, so both kinds resolve.
            foreach (var file in Directory.GetFiles(Bin, "*.dll").Concat(new[] { "AddonBuilder.exe", "AddonBuilder.exe.config" }))
                File.Copy(Path.Combine(Bin, file), Path.Combine(app, Path.GetFileName(file)));
            foreach (var tool in new[] { "Binarize/binarize", "CfgConvert/CfgConvert", "FileBank/FileBank", "DSSignFile/DSSignFile" }) {
                Directory.CreateDirectory(Path.Combine(Tools, Path.GetDirectoryName(tool)));
                File.Copy(Path.Combine(Bin, Path.GetFileName(tool) + ".exe"), Path.Combine(Tools, tool + ".exe"));
            }
            File.Copy(Path.Combine(Bin, "exclude.lst"), Path.Combine(Tools, "FileBank", "exclude.lst"));
            Directory.CreateDirectory(Path.Combine(Addon, "data"));
            File.WriteAllText(Path.Combine(Addon, "config.cpp"), "class CfgPatches\r\n{\r\n\tclass myaddon\r\n\t{\r\n\t\tunits[]={};\r\n\t};\r\n};\r\n");
            File.WriteAllText(Path.Combine(Addon, "data", "box.p3d"), "model");
            File.WriteAllText(Path.Combine(Addon, "data", "box_co.paa"), "texture");
            File.WriteAllText(Path.Combine(Addon, "data", "box_nohq.tga"), "source texture");
            File.WriteAllText(Path.Combine(Root, "mykey.biprivatekey"), "private key");
        }

        public string Key => Path.Combine(Root, "mykey.biprivatekey");

        /// <summary>Runs AddonBuilder.exe under Mono from its folder and returns what it printed.</summary>
        public string Run(params string[] args) {
            var start = new ProcessStartInfo("mono", "\"" + Path.Combine(Tools, "AddonBuilder", "AddonBuilder.exe") + "\" " +
                                                     string.Join(" ", args.Select(a => "\"" + a + "\""))) {
                UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true,
                WorkingDirectory = Path.Combine(Tools, "AddonBuilder")
            };
            // MONO_IOMAP=all lets Mono find files whose paths differ in case or use backslashes.
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            using (var process = Process.Start(start)) {
                // Standard error is drained asynchronously while standard output is read to its
                // end, so neither pipe can fill and stall the child; stdout comes first in the
                // result, not interleaved.
                var error = process.StandardError.ReadToEndAsync();
                var output = process.StandardOutput.ReadToEnd();
                process.WaitForExit();
                return output + error.Result;
            }
        }

        /// <summary>The header properties and the file names of a .pbo.</summary>
        public static (Dictionary<string, string> properties, List<string> files) ReadPbo(string path) {
            var properties = new Dictionary<string, string>();
            var files = new List<string>();
            using (var reader = new BinaryReader(File.OpenRead(path))) {
                // Each entry is a zero-terminated name, a 32-bit method and 16 more bytes. A first
                // entry with that method holds the header properties as name/value pairs ending at
                // an empty name. A later empty name ends the table, and file data is never read.
                for (bool first = true; ; first = false) {
                    var name = Text(reader);
                    var method = reader.ReadUInt32();
                    reader.ReadBytes(16);
                    if (first && method == 0x56657273) {
                        for (var key = Text(reader); key.Length > 0; key = Text(reader)) properties[key] = Text(reader);
                    } else if (name.Length == 0) {
                        return (properties, files);
                    } else {
                        files.Add(name);
                    }
                }
            }
        }

        static string Text(BinaryReader reader) {
            var bytes = new List<byte>();
            // A string with no zero byte reads past the end, and BinaryReader throws.
            for (var b = reader.ReadByte(); b != 0; b = reader.ReadByte()) bytes.Add(b);
            return Encoding.UTF8.GetString(bytes.ToArray());
        }

        public void Dispose() {
            // Only IOException is swallowed, leaving the folder behind; other failures propagate
            // into the test.
            try { Directory.Delete(Root, true); } catch (IOException) { }
        }
    }
}
