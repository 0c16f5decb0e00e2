using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Utils.IO.PortableExecutable
{
    public enum Bitness
    {
        Bitness32,
        Bitness64,
    }

    /// <summary>
    /// Reads the bitness of a DLL from its PE header.
    /// </summary>
    public static class PeFile
    {
        /// <summary>
        /// Bitness32 for an i386 PE32 DLL, Bitness64 for an AMD64 PE32+ DLL, null for anything
        /// else (not a PE file, not a DLL, truncated, or machine and header kind disagreeing).
        /// </summary>
        public static Bitness? GetDllBitness(string path)
        {
            try
            {
                using (var reader = new BinaryReader(File.OpenRead(path)))
                {
                    var stream = reader.BaseStream;
                    if (stream.Length < 0x40 || reader.ReadUInt16() != 0x5A4D) return null; // "MZ"
                    stream.Position = 0x3C;
                    var peOffset = reader.ReadInt32();
                    if (peOffset < 0 || peOffset + 26 > stream.Length) return null;
                    stream.Position = peOffset;
                    if (reader.ReadUInt32() != 0x00004550) return null; // "PE\0\0"
                    var machine = reader.ReadUInt16();
                    stream.Position = peOffset + 22;
                    var characteristics = reader.ReadUInt16();
                    var magic = reader.ReadUInt16(); // optional header
                    if ((characteristics & 0x2000) == 0) return null; // IMAGE_FILE_DLL
                    if (machine == 0x014C && magic == 0x10B) return Bitness.Bitness32;
                    if (machine == 0x8664 && magic == 0x20B) return Bitness.Bitness64;
                    return null;
                }
            }
            catch (IOException)
            {
                return null;
            }
        }
    }

    /// <summary>
    /// One DLL of the content. A game extension has an expected bitness (its name ends in _x64
    /// for 64 bits); any other library only has to be a valid DLL of either bitness.
    /// </summary>
    public class ExtensionLibraryFile
    {
        private readonly Bitness? _expected;
        private readonly Bitness? _actual;

        public ExtensionLibraryFile(string fullName, Bitness? expected)
        {
            FullName = fullName;
            _expected = expected;
            _actual = PeFile.GetDllBitness(fullName);
        }

        public string FullName { get; private set; }
        public Bitness Bitness { get { return _expected ?? _actual ?? Bitness.Bitness32; } }
        public bool IsCorrect32Bit { get { return _actual == Bitness.Bitness32; } }
        public bool IsCorrect64Bit { get { return _actual == Bitness.Bitness64; } }
        public bool IsCorrect { get { return _actual != null && (_expected == null || _actual == _expected); } }
    }

    /// <summary>
    /// A game extension under its name without the _x64 suffix, with its 32-bit and 64-bit files.
    /// </summary>
    public class ExtensionLibrary
    {
        public ExtensionLibrary(string invariantName, IEnumerable<ExtensionLibraryFile> files)
        {
            InvariantName = invariantName;
            Files = files.ToList();
        }

        public string InvariantName { get; private set; }
        public IList<ExtensionLibraryFile> Files { get; private set; }
        public bool Has32Bit { get { return Files.Any(f => f.Bitness == Bitness.Bitness32); } }
        public bool Has64Bit { get { return Files.Any(f => f.Bitness == Bitness.Bitness64); } }
    }

    public class ExtensionLibrariesCheckResult
    {
        public ExtensionLibrariesCheckResult(IList<ExtensionLibrary> extensionLibraries, IList<ExtensionLibraryFile> otherLibraries)
        {
            ExtensionLibraries = extensionLibraries;
            OtherLibraries = otherLibraries;
        }

        public IList<ExtensionLibrary> ExtensionLibraries { get; private set; }
        public IList<ExtensionLibraryFile> OtherLibraries { get; private set; }
        public bool AnyLibraries { get { return ExtensionLibraries.Any(); } }
        public bool Any32Bit { get { return ExtensionLibraries.Any(l => l.Has32Bit); } }
        public bool Any64Bit { get { return ExtensionLibraries.Any(l => l.Has64Bit); } }
    }

    /// <summary>
    /// The DLLs in the content root are the game extensions (name.dll 32-bit, name_x64.dll
    /// 64-bit); DLLs in subfolders are other libraries.
    /// </summary>
    public class ExtensionLibrariesChecker
    {
        private const string Suffix64 = "_x64";

        public ExtensionLibrariesCheckResult Check(string rootDir)
        {
            var extensions = FileSystemUtils.EnumerateFiles(rootDir, new[] { "*.dll" }, SearchOption.TopDirectoryOnly)
                .Select(path =>
                {
                    var name = Path.GetFileNameWithoutExtension(path);
                    var is64 = name.EndsWith(Suffix64, StringComparison.OrdinalIgnoreCase);
                    return new
                    {
                        Name = (is64 ? name.Substring(0, name.Length - Suffix64.Length) : name).ToLowerInvariant(),
                        File = new ExtensionLibraryFile(path, is64 ? Bitness.Bitness64 : Bitness.Bitness32)
                    };
                })
                .GroupBy(t => t.Name, t => t.File)
                .Select(g => new ExtensionLibrary(g.Key, g))
                .ToList();
            var others = Directory.EnumerateDirectories(rootDir)
                .SelectMany(dir => FileSystemUtils.EnumerateFiles(dir, new[] { "*.dll" }, SearchOption.AllDirectories))
                .Select(path => new ExtensionLibraryFile(path, null))
                .ToList();
            return new ExtensionLibrariesCheckResult(extensions, others);
        }
    }
}
