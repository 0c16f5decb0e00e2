using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using PublisherCmd;
using Xunit;

namespace Tests.PublisherCmd016
{
    /// <summary>
    /// Runs PublisherCmd.exe under Mono, from its start, against the Steam stand-in's folder.
    /// </summary>
    public class PublisherCmd016Tests : IDisposable
    {
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "pcmd016_" + Guid.NewGuid().ToString("N"));
        private string Steam => Path.Combine(_dir, "steam");
        private string Mod => Path.Combine(_dir, "mod");
        private string ItemDir(ulong id) => Path.Combine(Steam, "items", id.ToString());

        public PublisherCmd016Tests()
        {
            Directory.CreateDirectory(Path.Combine(Mod, "addons"));
            File.WriteAllText(Path.Combine(Mod, "addons", "a.pbo"), "pbo");
            Directory.CreateDirectory(Path.Combine(_dir, "empty"));
            File.WriteAllText(Path.Combine(_dir, "empty.txt"), " \n");
            File.WriteAllText(Path.Combine(_dir, "note.txt"), "Note from a file");
            Item(123456, "tags=Mod,Weapon");
            Item(777, "tags=Scenario");
            Item(555, "tags=Mod\nauthor=42");
        }

        public void Dispose()
        {
            Directory.Delete(_dir, true);
        }

        private void Item(ulong id, string lines)
        {
            Directory.CreateDirectory(ItemDir(id));
            File.WriteAllText(Path.Combine(ItemDir(id), "item.txt"), "title=Item " + id + "\n" + lines + "\n");
        }

        private static (int Code, string Output) RunExe(string exe, string steam, params string[] args)
        {
            var psi = new ProcessStartInfo("mono", "\"" + exe + "\" " + string.Join(" ", args.Select(a => "\"" + a + "\"")))
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
            };
            psi.EnvironmentVariables["STEAM_STANDIN_DIR"] = steam;
            using (var p = Process.Start(psi))
            {
                var output = p.StandardOutput.ReadToEndAsync();
                var error = p.StandardError.ReadToEndAsync();
                if (!p.WaitForExit(60000))
                {
                    p.Kill();
                    Assert.Fail("PublisherCmd did not end: " + string.Join(" ", args));
                }
                p.WaitForExit();
                return (p.ExitCode, output.Result + error.Result);
            }
        }

        private (int Code, string Output) Run(params string[] args)
        {
            return RunExe(typeof(ConsoleStatusReporter).Assembly.Location, Steam, args);
        }

        [Fact]
        public void Update_UploadsACopyWithMetadataFile()
        {
            var (code, output) = Run("update", "-id=123456", "/CHANGENOTE:Fixed the sights", "--path=" + Mod, "/nologo");

            Assert.True(code == 0, output);
            Assert.Contains("- PublishingToSteamWorkshop", output);
            Assert.Contains("Workshop Item 123456 was sucessfully updated.", output);
            var content = Path.Combine(ItemDir(123456), "content");
            Assert.True(File.Exists(Path.Combine(content, "addons", "a.pbo")));
            var meta = File.ReadAllText(Path.Combine(content, "meta.cpp"));
            Assert.Contains("publishedid = 123456;", meta);
            Assert.Contains("name = \"Item 123456\";", meta);
            Assert.False(File.Exists(Path.Combine(Mod, "meta.cpp")));
            Assert.Equal("Fixed the sights", File.ReadAllText(Path.Combine(ItemDir(123456), "changenotes.txt")).Trim());
        }

        [Fact]
        public void Update_TakesTheNoteFromTheFileWhenNoNoteIsGiven()
        {
            var (code, output) = Run("update", "/id:123456", "/changeNoteFile:" + Path.Combine(_dir, "note.txt"), "/path:" + Mod, "/nologo", "/nosummary");

            Assert.True(code == 0, output);
            Assert.Equal("Note from a file", File.ReadAllText(Path.Combine(ItemDir(123456), "changenotes.txt")).Trim());
        }

        [Theory]
        [InlineData("bogus /id:123456 /changeNote:x /path:{mod}", 1, "")]
        [InlineData("update /changeNote:x /path:{mod}", 2, "Required parameter is missing: /id")]
        [InlineData("update /id:123456 /path:{mod}", 2, "One of required parameter is missing")]
        [InlineData("update /id:123456 /changeNote /path:{mod}", 2, "SYNTAX:")]
        [InlineData("update /id:123456 /id:123456 /changeNote:x /path:{mod}", 2, "SYNTAX:")]
        [InlineData("update /id:123456 /changeNote:x /path:{dir}/missing", 2, "Directory")]
        [InlineData("update /id:123456 /changeNoteFile:{dir}/missing.txt /path:{mod}", 2, "File")]
        [InlineData("update /id:123456 /changeNoteFile:{dir}/empty.txt /path:{mod}", 4, "is empty")]
        [InlineData("update /id:999 /changeNote:x /path:{mod}", 6, "Can't retrieve information about Workshop Item '999'")]
        [InlineData("update /id:777 /changeNote:x /path:{mod}", 7, "Only mods")]
        [InlineData("update /id:123456 /changeNote:x /path:{dir}/empty", 100, "No PBO files are included")]
        [InlineData("update /id:555 /changeNote:x /path:{mod}", (512 + 15) & 0xFF, "Steam error code: 15")] // exit status is 8 bits here
        public void Update_Errors_EndWithTheirExitCode(string commandLine, int expectedCode, string expectedText)
        {
            var args = commandLine.Replace("{mod}", Mod).Replace("{dir}", _dir).Split(' ');

            var (code, output) = Run(args);

            Assert.Equal(expectedCode, code);
            Assert.Contains(expectedText, output);
            Assert.False(File.Exists(Path.Combine(ItemDir(123456), "changenotes.txt")));
        }

        [Fact]
        public void Update_SteamNotRunning_Exits17()
        {
            var (code, output) = RunExe(typeof(ConsoleStatusReporter).Assembly.Location, Path.Combine(_dir, "no-steam"), "update", "/id:123456", "/changeNote:x", "/path:" + Mod);

            Assert.Equal(17, code);
            Assert.Contains("SteamIsNotRunning", output);
        }

        [Fact]
        public void Update_SteamFailingToStart_Exits19()
        {
            // Without config.bin beside the program the Steam start-up fails.
            var bin = Path.Combine(_dir, "bin");
            Directory.CreateDirectory(bin);
            var from = Path.GetDirectoryName(typeof(ConsoleStatusReporter).Assembly.Location);
            foreach (var file in new[] { "PublisherCmd.exe", "PublisherLib.dll", "SteamLayerWrap.dll", "Utils.dll", "SharedResources.dll", "log4net.dll" })
            {
                File.Copy(Path.Combine(from, file), Path.Combine(bin, file));
            }

            var (code, output) = RunExe(Path.Combine(bin, "PublisherCmd.exe"), Steam, "update", "/id:123456", "/changeNote:x", "/path:" + Mod);

            Assert.Equal(19, code);
            Assert.Contains("SteamInitializationFailed", output);
        }
    }
}
