using System;
using System.Collections;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Resources;
using System.Text;
using AddonBuilder;
using AddonBuilder.Properties;
using Microsoft.Win32;
using Xunit;

namespace Tests.AddonBuilder001Window {
    /// <summary>
    /// The window's rules that name no window type, so they run under Mono: start-up defaults, the view
    /// mirroring the settings and checking the paths, the console view, and the resources and settings
    /// that the window code reads by key. The view model runs in an application domain configured by
    /// AddonBuilder.exe.config, as in the program.
    /// </summary>
    public class AddonBuilder001WindowTests : IDisposable {
        readonly string root = Path.Combine(Path.GetTempPath(), "ab001w-" + Guid.NewGuid().ToString("N"));
        readonly AppDomain domain;
        readonly Probe probe;

        public AddonBuilder001WindowTests() {
            Directory.CreateDirectory(root);
            var bin = AppDomain.CurrentDomain.BaseDirectory;
            domain = AppDomain.CreateDomain("ab001w", null, new AppDomainSetup {
                ApplicationBase = bin, ConfigurationFile = Path.Combine(bin, "AddonBuilder.exe.config")
            });
            probe = (Probe)domain.CreateInstanceAndUnwrap(typeof(Probe).Assembly.FullName, typeof(Probe).FullName);
            probe.RegisterTools(Path.Combine(root, "tools"));
        }

        public void Dispose() {
            probe.RegisterTools(null);
            AppDomain.Unload(domain);
            Directory.Delete(root, true);
        }

        [Fact]
        public void StartUpFillsOnlyBlankSettingsFromTheToolsFolderAndSteamUser() {
            var tools = Path.Combine(root, "tools");
            var first = probe.StartUp(authorDefault: true, author: "", binarize: "/my/binarize.exe");
            Assert.Equal("/my/binarize.exe", first[0]);
            Assert.Equal(tools + "/CfgConvert/CfgConvert.exe", first[1]);
            Assert.Equal(tools + "/FileBank/FileBank.exe", first[2]);
            Assert.Equal(tools + "/DSSignFile/DSSignFile.exe", first[3]);
            Assert.Equal(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Temp"), first[4]);
            Assert.Equal(Environment.UserName, first[5]);

            Assert.Equal("Me", probe.StartUp(authorDefault: true, author: "Me", binarize: "")[5]);
            Assert.Equal("", probe.StartUp(authorDefault: false, author: "", binarize: "")[5]);
            // A build from these settings names the Steam user by the user's id.
            var author = probe.BuiltAuthor(root);
            Assert.True(ulong.TryParse(author, out _), author);
        }

        [Fact]
        public void ViewShowsTheSettingsChecksThePathsAndShowsTheConsole() {
            var view = probe.Loaded(root, Path.Combine(root, "out"));
            Assert.Equal(new[] { root, Path.Combine(root, "out"), "False", "True", "True", "True", "False" }, view);

            Assert.Null(probe.Errors(root, Path.Combine(root, "out")));
            Assert.StartsWith("Source directory: ", probe.Errors("addons/a", Path.Combine(root, "out")));
            Assert.StartsWith("Destination path: ", probe.Errors(root, "out"));
            Assert.StartsWith("Source directory: ", probe.Errors("", ""));

            Assert.Equal("packing...", probe.Console("packing..."));
        }

        [Fact]
        public void OptionalPathsMayStayEmptyButMustExistOnceSet() {
            // The options' project folder and private key are optional; the source folder is not.
            Assert.Null(Utils.ValidationFunctions.ValidateAbsoluteDirectory("", true));
            Assert.Null(Utils.ValidationFunctions.ValidateAbsoluteFile(null, true));
            Assert.Null(Utils.ValidationFunctions.ValidateAbsoluteDirectory(root, true));
            Assert.Equal("the directory does not exist.", Utils.ValidationFunctions.ValidateAbsoluteDirectory(Path.Combine(root, "no"), true));
            Assert.Equal("the file does not exist.", Utils.ValidationFunctions.ValidateAbsoluteFile(root, true));
            Assert.Equal("the path is not absolute.", Utils.ValidationFunctions.ValidateAbsoluteFile("key.biprivatekey", true));
        }

        [Fact]
        public void WindowResourcesAndSettingsHoldWhatTheCodeReadsByKey() {
            var baml = ReadBaml();
            var keys = typeof(Strings).GetProperties(BindingFlags.Public | BindingFlags.Static).Select(p => p.Name)
                .Concat(typeof(MessageBoxTemplates).GetMethods(BindingFlags.Public | BindingFlags.Static)
                    .Where(m => m.Name.StartsWith("get_")).Select(m => m.Name.Substring(4))).ToList();
            Assert.Equal(21, keys.Count);
            Assert.All(keys, key => Assert.Contains(key, baml["app.baml"]));
            Assert.Contains("LogTextBox", baml["mainwindow.baml"]);
            // Each command the view model offers has a control in the window.
            Assert.All(typeof(MainViewModel).GetProperties().Where(p => p.Name.EndsWith("Command")),
                command => Assert.Contains(command.Name, baml["mainwindow.baml"]));
            Assert.All(new[] { "OkBtn_PART", "VersionLabel_PART" }, part => Assert.Contains(part, baml["aboutwindow.baml"]));
            Assert.StartsWith("https://", probe.Setting("PrerequirementsTroubleshootingUrl"));
        }

        /// <summary>The compiled markup of AddonBuilder.exe, as text (names are kept in UTF-8).</summary>
        static System.Collections.Generic.Dictionary<string, string> ReadBaml() {
            var result = new System.Collections.Generic.Dictionary<string, string>();
            var assembly = typeof(MainViewModel).Assembly;
            using (var reader = new ResourceReader(assembly.GetManifestResourceStream("AddonBuilder.g.resources")))
                foreach (DictionaryEntry entry in reader)
                    using (var text = new StreamReader((Stream)entry.Value, Encoding.UTF8))
                        result[(string)entry.Key] = text.ReadToEnd();
            return result;
        }
    }

    /// <summary>Runs the view model in the test's application domain.</summary>
    public class Probe : MarshalByRefObject {
        /// <summary>The Steam stand-in reports the tools folder that the installer registered (null: none).</summary>
        public void RegisterTools(string path) {
            using (var key = Registry.CurrentUser.CreateSubKey(@"Software\Bohemia Interactive\arma 3 tools")) {
                if (path == null) key.DeleteValue("path", false);
                else key.SetValue("path", path);
            }
        }

        MainViewModel NewViewModel() {
            // As the program starts: the Steam client, then the main window's view model.
            Steam.SteamHelper.Instance().Init();
            return new MainViewModel();
        }

        public string[] StartUp(bool authorDefault, string author, string binarize) {
            var settings = Settings.Default;
            settings.AuthorDefault = authorDefault;
            settings.Author = author;
            settings.BinarizeExePath = binarize;
            settings.CfgConvertExePath = settings.FilebankExePath = settings.DssignfileExePath = settings.TempDir = "";
            NewViewModel().UpdateSettingsWithDefaults();
            return new[] { settings.BinarizeExePath, settings.CfgConvertExePath, settings.FilebankExePath,
                           settings.DssignfileExePath, settings.TempDir, settings.Author };
        }

        public string BuiltAuthor(string source) {
            StartUp(authorDefault: true, author: "", binarize: "");
            Settings.Default.SourceDir = Settings.Default.DestDir = source;
            return new BuilderConfiguration(Settings.Default, (cfgName, newName) => newName).Author;
        }

        public string[] Loaded(string source, string destination) {
            var settings = Settings.Default;
            settings.SourceDir = source;
            settings.DestDir = destination;
            settings.Binarize = false;
            settings.BinarizeAllTextures = settings.ClearTemp = settings.CreateSignature = true;
            settings.NoLogs = false;
            var vm = NewViewModel();
            vm.ViewLoaded();
            return new[] { vm.SourceDirectoryPath, vm.DestinationDirectoryPath }.Concat(new[] {
                vm.Binarize, vm.BinarizeAllTextures, vm.ClearTemporaryDirectory, vm.SignOutputFile, vm.DisableLogs
            }.Select(b => b.ToString())).ToArray();
        }

        public string Errors(string source, string destination) {
            var vm = NewViewModel();
            vm.SourceDirectoryPath = source;
            vm.DestinationDirectoryPath = destination;
            var errors = new[] { vm[nameof(vm.SourceDirectoryPath)], vm[nameof(vm.DestinationDirectoryPath)] }
                .Where(e => !string.IsNullOrEmpty(e)).ToArray();
            return errors.Length == 0 ? null : string.Join("\n", errors);
        }

        public string Console(string text) {
            var vm = NewViewModel();
            System.Console.Write(text);
            return vm.ConsoleOutput;
        }

        public string Setting(string key) => ConfigurationManager.AppSettings[key];
    }
}
