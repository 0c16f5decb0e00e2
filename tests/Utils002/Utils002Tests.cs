/*
 * Exercises checkSum against a throwaway game folder built for each test: the constructor writes a
 * marker file and four files under Addons and Curator/Addons, and Dispose deletes the whole
 * folder. Expected hashes come from Hex over the same text, so no literal digests appear.
 */
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using arma3_utils;
using Xunit;

namespace Tests.Utils002 {
    /// <summary>002's public calls on a game folder: checkSum.store, generateFromDirectory and get.</summary>
    public class Utils002Tests : IDisposable {
        /// <summary>
        /// A unique name per instance; xUnit builds a new instance for every test, so tests never
        /// see each other's files.
        /// </summary>
        readonly string game = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "game-" + Guid.NewGuid().ToString("N"))).FullName;

        public Utils002Tests() {
            // An empty marker; the error test deletes it so the folder no longer passes as an
            // install.
            File.WriteAllText(Path.Combine(game, "arma3.placeholder"), "");
            Package(@"Addons/a.pbo", "a");
            Package(@"Addons/sub/b.ebo", "bb");
            // Neither .pbo nor .ebo, so no expected result lists it.
            Package(@"Addons/notes.txt", "not a package");
            Package(@"Curator/Addons/c.pbo", "ccc");
        }

        public void Dispose() => Directory.Delete(game, true);

        void Package(string name, string text) {
            var file = Path.Combine(game, name);
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            File.WriteAllText(file, text);
        }

        /// <summary>
        /// Two lowercase hex digits per byte of the UTF-8 text, giving 32 characters for MD5 and 64
        /// for SHA-256.
        /// </summary>
        static string Hex(HashAlgorithm algorithm, string text) =>
            string.Concat(algorithm.ComputeHash(System.Text.Encoding.UTF8.GetBytes(text)).Select(b => b.ToString("x2")));

        [Fact]
        public void Store_WritesMd5SumsOfThePackagesIntoTheFolder() {
            Assert.True(checkSum.store(game, arma3Packages.Vanilla));
            var lines = File.ReadAllLines(Path.Combine(game, "Addons", "_hashsum.md5"));
            // Braces, source, timestamp and one line each for a.pbo and sub/b.ebo; Vanilla leaves
            // out Curator's c.pbo, and the last entry has no trailing comma.
            Assert.Equal(6, lines.Length);
            Assert.Equal("{", lines[0]);
            // Backslashes in the path appear doubled, as in escaped JSON text.
            Assert.Equal($@"  ""source"", ""{game.Replace(@"\", @"\\")}\\Addons\\"",", lines[1]);
            Assert.Matches(@"^  ""timestamp"", ""\d+"",$", lines[2]);
            Assert.EndsWith($@"a.pbo"",  ""{Hex(MD5.Create(), "a")}"",", lines[3]);
            Assert.EndsWith($@"b.ebo"",  ""{Hex(MD5.Create(), "bb")}""", lines[4]);
            Assert.Equal("}", lines[5]);
        }

        [Fact]
        public void GenerateFromDirectory_All_PairsEveryPackageWithItsSha256() {
            var result = checkSum.generateFromDirectory(game, arma3Packages.All, hashSumType.sha256);
            // The list alternates path and hash, so entry 2i pairs with 2i+1; sorting by name
            // removes any dependence on search order.
            var pairs = Enumerable.Range(0, result.Count / 2)
                .Select(i => (Path.GetFileName(result[2 * i].Replace('\\', '/')), result[2 * i + 1])).OrderBy(p => p.Item1);
            Assert.Equal(new[] { ("a.pbo", Hex(SHA256.Create(), "a")), ("b.ebo", Hex(SHA256.Create(), "bb")),
                ("c.pbo", Hex(SHA256.Create(), "ccc")) }, pairs);
        }

        [Fact]
        public void FolderWithoutMarker_OrWithoutThePackageFolder_GivesErrorEntries() {
            File.Delete(Path.Combine(game, "arma3.placeholder"));
            Assert.Equal(new[] { "Error:", "Given directory does not contain a valid install of Arma 3" },
                checkSum.generateFromDirectory(game, arma3Packages.Vanilla));
            // This marker passes the install check, but DLC_Kart's folder is missing, giving four
            // entries read as two pairs.
            File.WriteAllText(Path.Combine(game, "arma3.exe"), "");
            var result = checkSum.generateFromDirectory(game, arma3Packages.DLC_Kart);
            Assert.Equal(4, result.Count);
            Assert.Equal(new[] { "Error with pattern: *.pbo", "Error with pattern: *.ebo" }, new[] { result[0], result[2] });
        }
    }
}
