/*
 * Checks the batch builder's rules through its public entry points and one private field.
 * BuilderCommandLine.Parse is tested for options and the errors they raise. A Builder's private
 * _tasks list is read by reflection to see which steps run, and in what order. PackTask's folder
 * is checked under the temp path, and PBOMetaDataHelper's rewriting of a config's metadata class
 * is checked on sample text. Each test works in the folders of its own AddonBuilder001Install.
 */
using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Reflection;
using AddonBuilder;
using AddonBuilder.Tasks;
using Utils;
using Xunit;

namespace Tests.AddonBuilder001 {
    /// <summary>
    /// The rules the batch jobs rest on: the command line and its errors, the order of the build steps
    /// and the temp folder they share, and the metadata stamped into configs.
    /// </summary>
    public class AddonBuilder001RuleTests : IDisposable {
        /// <summary>
        /// xUnit makes a new instance of this class for each test, so each test gets its own
        /// install, and Dispose hands the cleanup to it.
        /// </summary>
        readonly AddonBuilder001Install install = new AddonBuilder001Install();

        public void Dispose() => install.Dispose();

        [Fact]
        public void CommandLineTakesDocumentedOptionsAndRejectsBadOnes() {
            var tool = Path.Combine(install.Tools, "FileBank", "FileBank.exe");
            // Options alone, with no source or output path, leave BatchExecution false; '=' splits
            // an option's name from its value.
            var gui = BuilderCommandLine.Parse(new[] { "-clear", "-filebank=" + tool, "-cfgConvert=" + tool });
            Assert.False(gui.BatchExecution);
            Assert.True(gui.ClearTemp);
            Assert.Equal(tool, gui.FilebankExePath);
            Assert.Equal(tool, gui.CfgConvertExePath);

            // Two leading positional paths make a batch run, and -binarizeFullLogs turns
            // BinarizeNoLogs off; without it BinarizeNoLogs is true, as the next assertion shows.
            var batch = BuilderCommandLine.Parse(new[] { install.Addon, install.Out, "-binarizeFullLogs", "-project=" + install.Project });
            Assert.True(batch.BatchExecution);
            Assert.False(batch.BinarizeNoLogs);
            Assert.True(BuilderCommandLine.Parse(new[] { install.Addon, install.Out }).BinarizeNoLogs);

            // Each refusal is an InvalidCommandLineArgumentException: a relative source names
            // source_path, an unknown option gives a message containing 'Invalid number', and
            // -sign without a value names signature.
            Assert.Equal("source_path", Assert.Throws<InvalidCommandLineArgumentException>(
                () => BuilderCommandLine.Parse(new[] { "addons/myaddon", install.Out })).ArgumentName);
            Assert.Contains("Invalid number", Assert.Throws<InvalidCommandLineArgumentException>(
                () => BuilderCommandLine.Parse(new[] { install.Addon, install.Out, "-unknown" })).Message);
            Assert.Equal("signature", Assert.Throws<InvalidCommandLineArgumentException>(
                () => BuilderCommandLine.Parse(new[] { install.Addon, install.Out, "-sign" })).ArgumentName);
            // A tools directory that does not exist is reported under directoryPath.
            Assert.Equal("directoryPath", Assert.Throws<InvalidCommandLineArgumentException>(
                () => BuilderCommandLine.Parse(new[] { install.Addon, install.Out, "-toolsDirectory=" + install.Root + "/none" })).ArgumentName);
        }

        Builder CreateBuilder(string source, params string[] options) {
            // The temp folder is always set to the install's Temp, so PackDir can be compared with
            // it; extra options follow the two positional paths.
            var args = BuilderCommandLine.Parse(new[] { source, install.Out, "-temp=" + install.Temp }.Concat(options).ToArray());
            // The default exe paths each begin with '/', and BuilderConfiguration receives them
            // together with install.Tools.
            var section = new AddonBuilderConfigurationSection {
                DefaultBinarizeExe = "/Binarize/binarize.exe", DefaultCfgConvertExe = "/CfgConvert/CfgConvert.exe",
                DefaultFileBankExe = "/FileBank/FileBank.exe", DefaultDssignFileExe = "/DSSignFile/DSSignFile.exe"
            };
            return new Builder(new BuilderConfiguration(args, install.Tools, section, new SteamUserData()));
        }

        /// <summary>
        /// Reads Builder's private _tasks list; if that field is renamed, GetField returns null and
        /// this throws a NullReferenceException.
        /// </summary>
        static object[] Tasks(Builder builder) =>
            ((IEnumerable)typeof(Builder).GetField("_tasks", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(builder)).Cast<object>().ToArray();

        [Fact]
        public void StepsRunInPipelineOrder() {
            // -clear puts ClearTempTask first, and -sign adds SignPBOTask after PackTask and
            // CopySignKeyTask at the very end.
            var binarize = Tasks(CreateBuilder(install.Addon, "-clear", "-sign=" + install.Key, "-binarizeAllTextures")).Select(t => t.GetType().Name);
            Assert.Equal(new[] {
                "ClearTempTask", "SyncFoldersTask", "CfgConvertTask", "TexturesLstBuilderTask", "BinarizeTask", "DeleteTextureLst",
                "RemoveEmptyFoldersTask", "TextureHeaderBinazrizeTask", "PackTask", "SignPBOTask", "CopyPBOTask", "CopySignKeyTask"
            }, binarize);
            // With -packonly, CopyToTemp and PackOnlyCfgTask replace the sync, config-conversion
            // and binarize steps; with no -clear or -sign, nothing is cleared or signed.
            var packOnly = Tasks(CreateBuilder(install.Addon, "-packonly")).Select(t => t.GetType().Name);
            Assert.Equal(new[] {
                "CopyToTemp", "PackOnlyCfgTask", "RemoveEmptyFoldersTask", "TextureHeaderBinazrizeTask", "PackTask", "CopyPBOTask"
            }, packOnly);
        }

        [Fact]
        public void TempFolderFollowsTheAddonsPathBelowTheProject() {
            // The project folder "m" is also a letter of "myaddon" and of the folders above it.
            var project = Path.Combine(install.Root, "mods", "m");
            var addon = Path.Combine(project, "addons", "myaddon");
            Directory.CreateDirectory(Path.GetDirectoryName(addon));
            // Moves the fixture's addon below the new project, so the source path begins with the
            // project path.
            Directory.Move(install.Addon, addon);
            var pack = Tasks(CreateBuilder(addon, "-project=" + project)).OfType<PackTask>().Single();
            // The expected PackDir keeps addons/myaddon whole, so the project part must be removed
            // as a whole folder, not letter by letter.
            Assert.Equal(Path.Combine(install.Temp, "addons", "myaddon"), pack.PackDir);
        }

        [Fact]
        public void StampingReplacesTheMetadataAndAsksWhichAuthorStays() {
            // CfgPatches holds its own author, which must survive; cfgMods holds the metadata,
            // including an author with quotes doubled inside the string and an old timepacked.
            var config = "class CfgPatches\r\n{\r\n\tclass a { author=\"inner\"; };\r\n};\r\nclass cfgMods\r\n{\r\n\tauthor=\"Old \"\"One\"\"\";\r\n\ttimepacked=\"1\";\r\n};\r\n";
            string asked = null;
            var stamped = new PBOMetaDataHelper("", "cfgMods");
            stamped.Load(System.Text.Encoding.UTF8.GetBytes(config));
            // The callback receives the config's author, with doubled quotes read back as single
            // ones, and then the window's author; whatever it returns is the author kept.
            var result = stamped.SetAuthor("New", (cfg, gui) => { asked = cfg + "|" + gui; return gui; })
                                .SetDependency("dep").SaveTime().GetResult();

            Assert.Equal("Old \"One\"|New", asked);
            Assert.Contains("class a { author=\"inner\"; };", result);
            Assert.Contains("author=\"New\";", result);
            Assert.Contains("dependency=\"dep\";", result);
            // Splitting on timepacked and skipping the first piece leaves one piece per
            // occurrence, so exactly one timepacked remains, and its old value is gone.
            Assert.Single(result.Split(new[] { "timepacked" }, StringSplitOptions.None).Skip(1));
            Assert.DoesNotContain("timepacked=\"1\"", result);

            // Without Load there is no existing author, so the callback, which would throw, is
            // never called; a null dependency adds no line.
            var fresh = new PBOMetaDataHelper("", "BIS_AddonInfo").SetAuthor("Me", (cfg, gui) => throw new InvalidOperationException())
                                                                    .SetDependency(null).GetResult();
            // A newly written class uses CRLF line ends and puts a tab before each entry.
            Assert.Equal("class BIS_AddonInfo\r\n{\r\n\tauthor=\"Me\";\r\n};\r\n", fresh);
        }
    }
}
