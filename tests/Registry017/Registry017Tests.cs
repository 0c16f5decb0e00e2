/*
 * Copies registry_x64.exe into a temporary install's Patches folder and runs it under mono.
 * MONO_REGISTRY_PATH is set to a folder inside that install, and the test then reads back the
 * values Mono stored for two application keys. The expected paths are built from the install's
 * root, so the test checks that the program derives them from that location.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Tests.LibCommon013;
using Xunit;

namespace Tests.Registry017 {
    /// <summary>
    /// 017's job: registry_x64.exe run with mono from install\Patches writes the converters' keys under
    /// HKEY_LOCAL_MACHINE\Software\TelviRix, here kept by Mono in a MONO_REGISTRY_PATH of the test's own.
    /// </summary>
    public class Registry017Tests {
        [Fact]
        public void RunFromPatches_WritesConverterKeysUnderInstallRoot() {
            using (var install = new LibCommon013Install()) {
                var exe = Path.Combine(install.Patches, "registry_x64.exe");
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "registry_x64.exe"), exe);
                var machine = Path.Combine(install.Root, "machine");
                // The working directory is Patches, the folder the program was copied into.
                var start = new ProcessStartInfo("mono", $"\"{exe}\"") {
                    UseShellExecute = false, WorkingDirectory = install.Patches, RedirectStandardOutput = true
                };
                start.EnvironmentVariables["MONO_REGISTRY_PATH"] = machine;
                using (var process = Process.Start(start)) {
                    // Standard output is drained before waiting so the child cannot stall on a
                    // full pipe.
                    process.StandardOutput.ReadToEnd();
                    process.WaitForExit();
                    Assert.Equal(0, process.ExitCode);
                }

                var root = install.Root;
                // Expected pairs are listed in name order to match the case-insensitive sort in
                // Values, e.g. "binarize" before "EXE" before "PATH".
                Assert.Equal(new[] { ("configpath", $@"{root}\ImageToPaa\TexConvert.cfg"), ("main", $@"{root}\ImageToPaa\") },
                    Values(machine, "textureconvert"));
                Assert.Equal(new[] { ("binarize", $@"{root}\BinMake\binMakeRules.txt"), ("EXE", "binMake.exe"), ("PATH", $@"{root}\BinMake\") },
                    Values(machine, "binmake"));
            }
        }

        /// <summary>The values of HKLM\Software\TelviRix\app as Mono stores them (values.xml in the key's folder).</summary>
        static (string, string)[] Values(string machine, string app) =>
            XDocument.Load(Path.Combine(machine, "LocalMachine", "software", "telvirix", app, "values.xml")).Root
                .Elements("value").Select(v => ((string) v.Attribute("name"), v.Value))
                .OrderBy(v => v.Item1, StringComparer.OrdinalIgnoreCase).ToArray();
    }
}
