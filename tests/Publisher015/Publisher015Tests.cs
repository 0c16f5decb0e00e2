using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using Publisher;
using Publisher.Steam;
using SteamLayerWrap;
using Xunit;

namespace Tests.Publisher015
{
    public class Publisher015Tests : IDisposable
    {
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "pub015_" + Guid.NewGuid().ToString("N"));

        public Publisher015Tests()
        {
            Directory.CreateDirectory(_dir);
        }

        public void Dispose()
        {
            Directory.Delete(_dir, true);
        }

        private string File(string relative, byte[] data = null)
        {
            var path = Path.Combine(_dir, relative);
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            System.IO.File.WriteAllBytes(path, data ?? new byte[] { 1 });
            return path;
        }

        /// <summary>A DLL header: machine 0x14C with PE32, or 0x8664 with PE32+.</summary>
        private static byte[] Dll(bool x64)
        {
            var b = new byte[0x100];
            b[0] = (byte)'M'; b[1] = (byte)'Z';
            BitConverter.GetBytes(0x40).CopyTo(b, 0x3C);
            Encoding.ASCII.GetBytes("PE\0\0").CopyTo(b, 0x40);
            BitConverter.GetBytes((ushort)(x64 ? 0x8664 : 0x14C)).CopyTo(b, 0x44);
            BitConverter.GetBytes((ushort)0x2102).CopyTo(b, 0x40 + 22);
            BitConverter.GetBytes((ushort)(x64 ? 0x20B : 0x10B)).CopyTo(b, 0x40 + 24);
            return b;
        }

        private static byte[] Signature(string keyName)
        {
            var key = new byte[20 + 64];
            Encoding.ASCII.GetBytes("RSA1").CopyTo(key, 8);
            return Encoding.ASCII.GetBytes(keyName + "\0").Concat(BitConverter.GetBytes(key.Length)).Concat(key).Concat(new byte[200]).ToArray();
        }

        private List<Type> Validate(ArmaWorkshopItemType type = ArmaWorkshopItemType.Mod)
        {
            return new ModContentStructureValidator().Validate(_dir, new[] { "Mod" }, type).Errors.Select(e => e.GetType()).ToList();
        }

        [Fact]
        public void Validator_PackagesOutsideTheRootAddonsFolder_AreOnlyAWarning()
        {
            File("addons/b.pbo");
            var misplaced = File("c.ebo");

            var result = new ModContentStructureValidator().Validate(_dir, new[] { "Mod" }, ArmaWorkshopItemType.Mod);

            var error = Assert.IsType<ModContentStructureValidator.PBOsNotUnderAddonsError>(Assert.Single(result.Errors));
            Assert.Equal(new[] { misplaced }, error.PBOs);
            Assert.Equal(Severity.Warning, error.Severity);
        }

        [Fact]
        public void Validator_MissingOrNestedAddonsFolder_AreErrors()
        {
            File("data/x.pbo");
            Assert.Equal(new[] { typeof(ModContentStructureValidator.NoAddonsDirError), typeof(ModContentStructureValidator.PBOsNotUnderAddonsError) }, Validate());

            File("data/Addons/y.pbo");
            Assert.Equal(new[] { typeof(ModContentStructureValidator.AddonsDirNotInRootError), typeof(ModContentStructureValidator.PBOsNotUnderAddonsError) }, Validate());
        }

        [Fact]
        public void Validator_ExtensionLibraries_NeedBothBitnessesAndValidFiles()
        {
            File("addons/a.pbo");
            File("ok.dll", Dll(false));
            File("ok_x64.dll", Dll(true));
            Assert.Empty(Validate());

            File("only32.dll", Dll(false));
            File("wrong_x64.dll", Dll(false));
            File("bin/broken.dll", new byte[] { 1, 2, 3 });
            var errors = new ModContentStructureValidator().Validate(_dir, new[] { "Mod" }, ArmaWorkshopItemType.Mod).Errors.ToList();

            Assert.Contains(errors, e => e is ModContentStructureValidator.ExtensionDllCorruptedError && e.Message.Contains("'wrong_x64.dll' doesn't have the expected bitness (should be 64-bit DLL)"));
            Assert.Contains(errors, e => e is ModContentStructureValidator.ExtensionMissingError && e.Message.EndsWith("missing their 64-bit version: only32"));
            Assert.Contains(errors, e => e is ModContentStructureValidator.DllCorruptedError && e.Message.Contains("'broken.dll'"));
            Assert.Contains(errors, e => e is ModContentStructureValidator.ExtensionMissingError && e.Message.EndsWith("missing their 32-bit version: wrong"));
            Assert.Equal(4, errors.Count);
        }

        [Fact]
        public void Validator_Signatures_AreCheckedBesideThePackages()
        {
            File("addons/a.pbo");
            File("addons/a.pbo.mykey.bisign", Signature("mykey"));
            Assert.Empty(Validate());

            File("addons/a.pbo.other.bisign", Signature("mykey"));
            Assert.Equal(new[] { typeof(ModContentStructureValidator.InvalidSignatureError) }, Validate());
        }

        [Fact]
        public void PatternLookups_MatchNamesWhateverTheirCase()
        {
            File("Addons/A.PBO");
            Assert.Empty(Validate());
            File("tools/run.BAT");
            Assert.True(new MaliciousFilesChecker().CheckForMaliciousFiles(_dir));
        }

        [Fact]
        public void Validator_OtherItemTypes_SkipTheChecks()
        {
            File("x.pbo");
            Assert.Empty(Validate(ArmaWorkshopItemType.Scenario));
            Assert.Equal(new[] { typeof(ModContentStructureValidator.NoAddonsDirError), typeof(ModContentStructureValidator.PBOsNotUnderAddonsError) }, Validate(ArmaWorkshopItemType.Campaign));
        }

        [Fact]
        public void MaliciousFilesChecker_FindsForbiddenExtensionsInTreeOrFile()
        {
            var checker = new MaliciousFilesChecker();
            File("addons/a.pbo");
            Assert.False(checker.CheckForMaliciousFiles(_dir));

            var tool = File("addons/tools/run.bat");
            Assert.True(checker.CheckForMaliciousFiles(_dir));
            Assert.True(checker.CheckForMaliciousFiles(tool));
            Assert.False(checker.CheckForMaliciousFiles(File("readme.EXE")));
            Assert.False(new MaliciousFilesChecker { FileExtensions = new string[0] }.CheckForMaliciousFiles(_dir));
        }

        [Fact]
        public async Task Worker_UploadsAProcessedCopyAndTagsForbiddenFilesForReview()
        {
            File("mod/addons/a.pbo");
            File("mod/setup.exe");
            var facade = new Facade();
            var reporter = new Reporter();

            var result = await new PublishingWorker(new IModContentProcessor[] { new AddMetadataFileContentProcessor() },
                new PublishedItemLite { SteamId = 42, ItemTitle = "T", ChangeNotes = "n" }, Path.Combine(_dir, "mod"), facade, new MaliciousFilesChecker(), reporter)
                .PublishWorkshopItemAsync();

            Assert.Equal(42ul, result.SteamId);
            Assert.True(facade.ContentOnly);
            Assert.Equal(new[] { TagNames.ContentReviewTagName }, facade.Tags);
            Assert.Equal(new[] { "a.pbo", "meta.cpp", "setup.exe" }, facade.Files);
            Assert.False(Directory.Exists(facade.ContentPath));
            Assert.False(System.IO.File.Exists(Path.Combine(_dir, "mod", "meta.cpp")));
            Assert.Equal("Started CopyingToTempDirectory PublishingToSteamWorkshop Completed:42", string.Join(" ", reporter.States));
        }

        [Fact]
        public async Task Worker_SteamFailure_IsAWorkshopUpdateErrorAndCleansUp()
        {
            File("mod/addons/a.pbo");
            var facade = new Facade { Failure = new SteamAsyncOperationFailedException(1, "refused", 15) };
            var reporter = new Reporter();

            var ex = await Assert.ThrowsAnyAsync<PublishingException>(() => new PublishingWorker(new IModContentProcessor[0],
                new PublishedItemLite { SteamId = 42 }, Path.Combine(_dir, "mod"), facade, new MaliciousFilesChecker(), reporter).PublishWorkshopItemAsync());

            Assert.Same(facade.Failure, ex.InnerException);
            Assert.False(Directory.Exists(facade.ContentPath));
            Assert.Equal("Failed", reporter.States.Last());
        }

        private class Reporter : IPublishProgressReporter
        {
            public readonly List<string> States = new List<string>();
            public void SetState(PublishState state) => States.Add(state.ToString());
            public void SetState(PublishState state, object param) => States.Add(state.ToString());
            public void SetProgress(int progress) { }
            public void SetCompleted(ulong publishedId) => States.Add("Completed:" + publishedId);
            public void ReportCleanupError(Exception exception) => States.Add("CleanupError");
        }

        /// <summary>Records what the worker hands over for upload.</summary>
        private class Facade : IPublishingFacade
        {
            public Exception Failure;
            public string ContentPath;
            public string[] Files;
            public List<string> Tags;
            public bool ContentOnly;
#pragma warning disable CS0067
            public event EventHandler<PublisherCompleteEventArgs> PublishCompleted;
            public event EventHandler<PublisherFailEventArgs> PublishFailed;
            public event EventHandler<PublisherProgressEventArgs> PublishProgress;
            public event EventHandler<PublisherCreateItemCompletedEventArgs> PublisherCreateItemCompleted;
            public event EventHandler<PublisherCreateItemFailedEventArgs> PublisherCreateItemFailed;
#pragma warning restore CS0067

            public Task UpdateAsync(PublishDesc descriptor, IProgress<int> progress, bool contentOnly, bool contributorItem)
            {
                ContentPath = descriptor.ContentPath;
                Files = Directory.GetFiles(ContentPath, "*", SearchOption.AllDirectories).Select(Path.GetFileName).OrderBy(f => f).ToArray();
                Tags = descriptor.Tags.ToList();
                ContentOnly = contentOnly;
                return Failure == null ? Task.CompletedTask : Task.FromException(Failure);
            }

            public Task UpdateAsync(PublishDesc descriptor, IProgress<int> progress) => throw new NotSupportedException();
            public void Publish(PublishDesc descriptor) => throw new NotSupportedException();
            public void UpdateOrPublish(PublishDesc descriptor) => throw new NotSupportedException();
            public void Update(PublishDesc descriptor) => throw new NotSupportedException();
            public void UnpublishById(ulong publishedId) => throw new NotSupportedException();
            public void CancelPublishing() => throw new NotSupportedException();
            public bool IsPublishing() => throw new NotSupportedException();
            public void CreateItem() => throw new NotSupportedException();
            public Task<ulong> CreateItemAsync() => throw new NotSupportedException();
        }
    }
}
