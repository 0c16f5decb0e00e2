/*
 * The test first detects with no keys present. It then writes keys for three runtime versions, one
 * of them reported only through the DevDiv servicing key, and detects again. Finally it changes
 * one value's kind and detects a third time. The finally block deletes both key trees so the next
 * run starts without them.
 */
using Microsoft.Win32;
using SharedResources;
using Xunit;

namespace Tests.SharedResources018
{
    /// <summary>
    /// Writes the runtime keys into HKLM (a temporary folder under ./test) and reads them as
    /// ApplicationBase and the applications do.
    /// </summary>
    public class SharedResources018PrerequirementsTests
    {
        private const string Vs = @"SOFTWARE\Microsoft\VisualStudio";
        private const string DevDiv = @"SOFTWARE\Microsoft\DevDiv";

        /// <summary>
        /// CreateSubKey opens the key when present and creates every missing level, so a nested
        /// path can be written in one call.
        /// </summary>
        private static void Set(string key, string name, object value, RegistryValueKind kind)
        {
            using (var k = Registry.LocalMachine.CreateSubKey(key))
                k.SetValue(name, value, kind);
        }

        private static PrerequirementsStatus Detect()
        {
            // A new verifier per call means each detection reads the registry as it stands at that
            // moment.
            return new PrerequirementsVerifier(new WindowsRegistryReader()).DetectPrerequirements();
        }

        [Fact]
        public void RuntimesAreReadFromTheRegistry()
        {
            try
            {
                // Detected before any key exists, so each runtime reads as missing and the overall
                // flag is false.
                var none = Detect();
                Assert.False(none.VisualCRuntime2010_X86_Installed);
                Assert.False(none.VisualCRuntime2013_X86_Installed);
                Assert.False(none.IsVisualCRuntimeOk);

                Set(Vs + @"\10.0\VC\VCRedist\x86", "Installed", 1, RegistryValueKind.DWord);
                Set(Vs + @"\10.0\VC\VCRedist\x86", "Version", "v10.0.40219", RegistryValueKind.String);
                Set(Vs + @"\11.0\VC\Runtimes\x86", "Installed", 1, RegistryValueKind.DWord);
                Set(Vs + @"\11.0\VC\Runtimes\x86", "Version", "v11.0.61030", RegistryValueKind.String);
                // 2013 only through the servicing key: installed, from DevDiv, with its version.
                Set(Vs + @"\12.0\VC\Runtimes\x86", "Installed", 0, RegistryValueKind.DWord);
                // With Installed 0 under the VisualStudio key for 12.0, the installed flag and
                // version asserted below can only come from these servicing values.
                Set(DevDiv + @"\vc\Servicing\12.0\RuntimeMinimum", "Install", 1, RegistryValueKind.DWord);
                Set(DevDiv + @"\vc\Servicing\12.0\RuntimeMinimum", "Version", "12.0.40660", RegistryValueKind.String);

                var status = Detect();
                Assert.True(status.VisualCRuntime2010_X86_Installed);
                Assert.Equal("v10.0.40219", status.VisualCRuntime2010_X86_Version);
                Assert.True(status.VisualCRuntime2012_X86_Installed);
                Assert.Equal("v11.0.61030", status.VisualCRuntime2012_X86_Version);
                // The 11.0 values came from its own key, so they are not marked as coming from the
                // servicing key.
                Assert.False(status.IsVisualCRuntime2012_X86_IsDevDiv);
                Assert.True(status.VisualCRuntime2013_X86_Installed);
                Assert.Equal("12.0.40660", status.VisualCRuntime2013_X86_Version);
                Assert.True(status.IsVisualCRuntime2013_X86_IsDevDiv);
                // With all three runtimes read as installed the overall flag is true, where with
                // none it was false.
                Assert.True(status.IsVisualCRuntimeOk);

                // A value of the wrong kind reads as not installed.
                Set(Vs + @"\11.0\VC\Runtimes\x86", "Installed", "1", RegistryValueKind.String);
                // The 11.0 Installed value is now the string "1", which reads as not installed, so
                // the overall flag turns false again.
                Assert.False(Detect().IsVisualCRuntimeOk);
            }
            finally
            {
                // Passing false keeps cleanup from throwing when a failed assertion stopped the
                // test before a key was made.
                Registry.LocalMachine.DeleteSubKeyTree(Vs, false);
                Registry.LocalMachine.DeleteSubKeyTree(DevDiv, false);
            }
        }
    }
}
