/*
 * Reports whether the x86 Visual C++ 2010, 2012 and 2013 runtimes are present by reading fixed
 * registry keys through an injected reader. DetectPrerequirements does all the reading through
 * GetDword and GetString, which turn any exception from the read or the cast into null. It then
 * derives each runtime's installed flag and version, plus a DevDiv flag for 2012 and 2013, and
 * packs them into a PrerequirementsStatus whose properties can only be set by its constructor.
 */
using System;
using Microsoft.Win32;

namespace SharedResources
{
	public class PrerequirementsStatus
	{
		public bool VisualCRuntime2010_X86_Installed { get; private set; }
		public string VisualCRuntime2010_X86_Version { get; private set; }

		public bool VisualCRuntime2012_X86_Installed { get; private set; }
		public string VisualCRuntime2012_X86_Version { get; private set; }
		public bool IsVisualCRuntime2012_X86_IsDevDiv { get; private set; }

		public bool VisualCRuntime2013_X86_Installed { get; private set; }
		public string VisualCRuntime2013_X86_Version { get; private set; }
		public bool IsVisualCRuntime2013_X86_IsDevDiv { get; private set; }

		public bool IsVisualCRuntimeOk
		{
			get
			{
				// True only when both the 2010 and 2012 runtimes were found; the 2013 properties
				// do not affect it.
				return VisualCRuntime2010_X86_Installed && VisualCRuntime2012_X86_Installed;
			}
		}

		public PrerequirementsStatus(bool visualCRuntime2010X86Installed, string visualCRuntime2010X86Version, bool visualCRuntime2012X86Installed, string visualCRuntime2012X86Version, bool isVisualCRuntime2012X86DevDiv,
			bool visualCRuntime2013X86Installed = false, string visualCRuntime2013X86Version = null, bool isVisualCRuntime2013X86DevDiv = false)
		{
			// The 2013 arguments are optional, so a caller passing only five arguments gets a
			// status reporting 2013 as absent, with a null version and DevDiv false.
			VisualCRuntime2013_X86_Installed = visualCRuntime2013X86Installed;
			VisualCRuntime2013_X86_Version = visualCRuntime2013X86Version;
			IsVisualCRuntime2013_X86_IsDevDiv = isVisualCRuntime2013X86DevDiv;
			VisualCRuntime2010_X86_Installed = visualCRuntime2010X86Installed;
			VisualCRuntime2010_X86_Version = visualCRuntime2010X86Version;
			VisualCRuntime2012_X86_Installed = visualCRuntime2012X86Installed;
			VisualCRuntime2012_X86_Version = visualCRuntime2012X86Version;
			IsVisualCRuntime2012_X86_IsDevDiv = isVisualCRuntime2012X86DevDiv;
		}
	}

	public class PrerequirementsVerifier
	{
		private readonly IRegistryReader _registryReader;

		/// <summary>
		/// Every registry read made by DetectPrerequirements goes through this reader.
		/// </summary>
		public PrerequirementsVerifier(IRegistryReader registryReader)
		{
			_registryReader = registryReader;
		}

		public PrerequirementsStatus DetectPrerequirements()
		{
			var VisualCRuntime2010_X86_Installed = GetDword(@"HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\VisualStudio\10.0\VC\VCRedist\x86", "Installed") == 1;
			var VisualCRuntime2010_X86_Version = GetString(@"HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\VisualStudio\10.0\VC\VCRedist\x86", "Version");

			var runtime2012Installed = GetDword(@"HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\VisualStudio\11.0\VC\Runtimes\x86", "Installed");
			var runtime2012Version = GetString(@"HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\VisualStudio\11.0\VC\Runtimes\x86", "Version");
			var runtimeMinimumInstalled = GetDword(@"HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DevDiv\vc\Servicing\11.0\RuntimeMinimum", "In\u200C\u200Bstall");
			var runtimeMinimumVersion = GetString(@"HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DevDiv\vc\Servicing\11.0\RuntimeMinimum", "Version");

			// Either key counts as installed. Example: Runtimes Installed null and RuntimeMinimum
			// 1 gives installed true, the RuntimeMinimum version and DevDiv true; Runtimes
			// Installed 1 gives the Runtimes version and DevDiv false whatever RuntimeMinimum
			// holds.
			var VisualCRuntime2012_X86_Installed = runtime2012Installed == 1 || runtimeMinimumInstalled == 1;
			var VisualCRuntime2012_X86_Version = runtime2012Installed == 1 ? runtime2012Version : runtimeMinimumVersion;
			var IsVisualCRuntime2012_X86_IsDevDiv = runtime2012Installed != 1 && runtimeMinimumInstalled == 1;

			// The 2013 runtime is read the same way, from the 12.0 keys.
			var runtime2013Installed = GetDword(@"HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\VisualStudio\12.0\VC\Runtimes\x86", "Installed");
			var runtime2013MinimumInstalled = GetDword(@"HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DevDiv\vc\Servicing\12.0\RuntimeMinimum", "Install");
			// Only the version under the chosen key is read; when neither Installed value is 1,
			// the RuntimeMinimum version is still read and reported.
			var runtime2013Version = runtime2013Installed == 1
				? GetString(@"HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\VisualStudio\12.0\VC\Runtimes\x86", "Version")
				: GetString(@"HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DevDiv\vc\Servicing\12.0\RuntimeMinimum", "Version");

			return new PrerequirementsStatus(VisualCRuntime2010_X86_Installed, VisualCRuntime2010_X86_Version, VisualCRuntime2012_X86_Installed, VisualCRuntime2012_X86_Version, IsVisualCRuntime2012_X86_IsDevDiv,
				runtime2013Installed == 1 || runtime2013MinimumInstalled == 1, runtime2013Version, runtime2013Installed != 1 && runtime2013MinimumInstalled == 1);
		}

		/// <summary>
		/// Passes 0 as the default; a value that is not an int fails the cast and yields null,
		/// which never equals 1.
		/// </summary>
		private int? GetDword(string key, string valueName)
		{
			try
			{
				return (int?)_registryReader.GetValue(key, valueName, 0);
			}
			catch (Exception)
			{
				return null;
			}
		}

		/// <summary>
		/// A value that is not a string fails the cast and yields null, as does any failure in the
		/// reader.
		/// </summary>
		private string GetString(string key, string valueName)
		{
			try
			{
				return (string)_registryReader.GetValue(key, valueName, null);
			}
			catch (Exception)
			{
				return null;
			}
		}
	}
}
