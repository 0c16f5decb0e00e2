using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Text;
using Xunit;

namespace Tests.AddonBuilder001 {
    /// <summary>
    /// The batch jobs of 001, each from the program's start: AddonBuilder.exe under Mono with the tool
    /// stand-ins in a tools folder laid out as the suite's.
    /// </summary>
    public class AddonBuilder001JobTests : IDisposable {
        readonly AddonBuilder001Install install = new AddonBuilder001Install();

        public void Dispose() => install.Dispose();

        string Pbo => Path.Combine(install.Out, "myaddon.pbo");

        [Fact]
        public void BuildConvertsBinarizesAndPacksWithTheOptionsGiven() {
            // A mixed-case addon folder with a config in a subfolder, packed under a prefix of its own.
            var addon = Path.Combine(install.Project, "addons", "MyAddon");
            Directory.Move(install.Addon, addon);
            Directory.CreateDirectory(Path.Combine(addon, "weapons"));
            File.WriteAllText(Path.Combine(addon, "weapons", "config.cpp"), "class CfgWeapons\r\n{\r\n\tclass gun {};\r\n};\r\n");
            var include = Path.Combine(install.Root, "include.txt");
            File.WriteAllText(include, "*.txt");
            File.WriteAllText(Path.Combine(addon, "data", "readme.txt"), "read me");
            var exclude = Path.Combine(install.Root, "exclude.lst");
            File.WriteAllText(exclude, "*.bak");
            File.WriteAllText(Path.Combine(addon, "data", "old.bak"), "backup");
            var tools = install.Tools;

            var output = install.Run(addon, install.Out, "-temp=" + install.Temp, "-project=" + install.Project,
                "-prefix=my/prefix", "-include=" + include, "-exclude=" + exclude, "-dependency=otherMod",
                "-binarize=" + tools + "/Binarize/binarize.exe", "-cfgconvert=" + tools + "/CfgConvert/CfgConvert.exe",
                "-filebank=" + tools + "/FileBank/FileBank.exe", "-dssignfile=" + tools + "/DSSignFile/DSSignFile.exe",
                "-toolsDirectory=" + tools, "-binarizeAllTextures", "-binarizeFullLogs");

            Assert.Contains("Build Successful", output);
            Assert.Contains("readme.txt", output.Substring(output.IndexOf("Copying whitelisted files")));
            Assert.Contains("Binarizing data", output);
            var (properties, files) = AddonBuilder001Install.ReadPbo(Path.Combine(install.Out, "MyAddon.pbo"));
            Assert.Equal("my/prefix", properties["prefix"]);
            Assert.Equal(new[] { "config.bin", "data\\box.p3d", "data\\box_co.paa", "data\\box_nohq.paa", "data\\readme.txt", "texHeaders.bin",
                                 "weapons\\config.bin" }, files.OrderBy(f => f, StringComparer.Ordinal));
            Assert.False(File.Exists(Path.Combine(addon, "textures.lst")));
            var config = ReadBinaryConfig(Path.Combine(install.Temp, "addons", "myaddon", "config.bin"));
            Assert.Contains("class myaddon", config);
            Assert.Contains("dependency=\"otherMod\";", config);
        }

        [Fact]
        public void PackOnlyPacksTheSourceWithTheAddonInfoInclude() {
            var output = install.Run(install.Addon, install.Out, "-temp=" + install.Temp, "-packonly", "-toolsDirectory=" + install.Tools);

            Assert.Contains("Build Successful", output);
            Assert.DoesNotContain("Binarizing", output);
            var (properties, files) = AddonBuilder001Install.ReadPbo(Pbo);
            Assert.Equal("myaddon", properties["prefix"]);
            Assert.Contains("config.cpp", files);
            Assert.Contains("BIS_AddonInfo.hpp", files);
            Assert.Contains("data\\box_nohq.tga", files);
            Assert.DoesNotContain("config.bin", files);
            var packed = File.ReadAllText(Path.Combine(install.Temp, "myaddon", "config.cpp"));
            Assert.StartsWith("#include \"BIS_AddonInfo.hpp\"", packed);
            Assert.StartsWith("class CfgPatches", File.ReadAllText(Path.Combine(install.Addon, "config.cpp")));
        }

        [Fact]
        public void SignPlacesTheSignatureBesideThePbo() {
            var output = install.Run(install.Addon, install.Out, "-temp=" + install.Temp, "-packonly", "-sign=" + install.Key,
                                     "-toolsDirectory=" + install.Tools);

            Assert.Contains("Build Successful", output);
            var signature = File.ReadAllBytes(Pbo + ".mykey.bisign");
            Assert.Equal("mykey\0", Encoding.UTF8.GetString(signature, 0, 6));
            Assert.False(File.Exists(Path.Combine(install.Temp, "myaddon.pbo.mykey.bisign")));
        }

        [Fact]
        public void ClearEmptiesTheAddonsTempFolderFirst() {
            var stale = Path.Combine(install.Temp, "myaddon", "stale.p3d");
            Directory.CreateDirectory(Path.GetDirectoryName(stale));
            File.WriteAllText(stale, "left from an earlier build");

            var output = install.Run(install.Addon, install.Out, "-temp=" + install.Temp, "-clear", "-toolsDirectory=" + install.Tools);

            Assert.Contains("Clearing temp folder", output);
            Assert.Contains("Build Successful", output);
            Assert.DoesNotContain("stale.p3d", AddonBuilder001Install.ReadPbo(Pbo).files);
        }

        [Fact]
        public void HelpAndBadArgumentsStopBeforeAnyBuild() {
            Assert.Contains("CLI mode:", install.Run("-help"));
            Assert.Contains("Destination dir is mandatory", install.Run(install.Addon));
            Assert.Contains("Invalid number of arguments", install.Run(install.Addon, install.Out, install.Temp));
            Assert.Contains("is not sub-path of source directory", install.Run(install.Addon, install.Out, "-project=" + install.Out));
            Assert.Contains("Signature file does NOT exists", install.Run(install.Addon, install.Out, "-sign=" + install.Key + ".missing"));
            Assert.False(Directory.Exists(install.Out));
        }

        [Fact]
        public void AFailingToolStopsTheBuildWithItsErrors() {
            var output = install.Run(install.Addon, install.Out, "-temp=" + install.Temp, "-toolsDirectory=" + install.Tools,
                                     "-binarize=" + install.Tools + "/DSSignFile/DSSignFile.exe");

            Assert.Contains("usage: DSSignFile", output);
            Assert.Contains("Build failed", output);
            Assert.DoesNotContain("Packing", output);
            Assert.False(File.Exists(Pbo));
        }

        static string ReadBinaryConfig(string path) {
            var bytes = File.ReadAllBytes(path);
            using (var deflate = new DeflateStream(new MemoryStream(bytes, 4, bytes.Length - 4), CompressionMode.Decompress))
            using (var reader = new StreamReader(deflate)) return reader.ReadToEnd();
        }
    }
}
