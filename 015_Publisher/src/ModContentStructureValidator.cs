/*
 * Checks a mod or campaign folder's layout and gathers every problem as an error list rather than
 * stopping at the first one. It looks for PBO/EBO files and a root Addons folder, and flags PBOs
 * that sit outside that folder. It also checks game-extension DLLs for corruption and for
 * 32/64-bit pairing, and checks PBO signature files. Each kind of problem is a nested
 * ValidateError subclass that carries a fixed message and severity.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Utils;
using Utils.GameData;
using Utils.IO;
using Utils.IO.PortableExecutable;
using Enumerable = System.Linq.Enumerable;

namespace Publisher
{
	public class ModContentStructureValidator : IModContentStructureValidator
	{
		/// <summary>
		/// Base for every error kind; the message and severity are fixed at construction and cannot
		/// change afterwards.
		/// </summary>
		public abstract class ValidateError : IValidateError
		{
			protected ValidateError(string message, Severity severity)
			{
				Message = message;
				Severity = severity;
			}

			#region Implementation of IValidateError

			public string Message { get; private set; }

			public Severity Severity { get; private set; }

			#endregion
		}

		public class NoAddonsDirError : ValidateError
		{
			public NoAddonsDirError() : base("Missing Addons folder", Severity.Error)
			{
			}
		}

		public class NoPBOError : ValidateError
		{
			public NoPBOError() : base("No PBO files are included", Severity.Error)
			{
			}
		}

		public class AddonsDirNotInRootError : ValidateError
		{
			public AddonsDirNotInRootError() : base("Addons folder was included, but it was not in the root directory", Severity.Error)
			{
			}
		}

		public class PBOsNotUnderAddonsError : ValidateError
		{
			/// <summary>
			/// This is the only kind reported as a Warning, and it keeps the offending PBO paths so
			/// they can be listed.
			/// </summary>
			public PBOsNotUnderAddonsError(IEnumerable<string> pbos) : base("Some PBO files were included outside of Addons folder", Severity.Warning)
			{
				PBOs = pbos;
			}

			public IEnumerable<string> PBOs { get; private set; }
		}

		public class DllCorruptedError : ValidateError
		{
			private readonly ExtensionLibraryFile _file;

			public DllCorruptedError(ExtensionLibraryFile file)
				: base($"DLL '{Path.GetFileName(file.FullName)}' is corrupted (it's not valid 32-bit nor 64-bit DLL). ", Severity.Error)
			{
				this._file = file;
			}
		}

		public class ExtensionMissingError : ValidateError
		{
			/// <summary>
			/// The bitness argument is the missing side; for example, Bitness64 lists the libraries
			/// that have only a 32-bit DLL.
			/// </summary>
			public ExtensionMissingError(string[] extensionNames, Bitness bitness)
				: base(GetMessage(extensionNames, bitness), Severity.Error)
			{
			}

			private static string GetMessage(string[] extensionNames, Bitness bitness)
			{
				string bitnessStr;
				switch(bitness)
				{
					case Bitness.Bitness32:
						bitnessStr = "32-bit";
						break;
					case Bitness.Bitness64:
						bitnessStr = "64-bit";
						break;
					default:
						bitnessStr = "(error)";
						break;
				}

				return $"You have 32-bit and 64-bit game extension in your mod, but some of these are missing their {bitnessStr} version: {string.Join(", ", extensionNames)}";
			}
		}

		public class ExtensionDllCorruptedError : ValidateError
		{
			private readonly ExtensionLibraryFile _file;

			public ExtensionDllCorruptedError(ExtensionLibraryFile file) 
				: base(GetMessage(file), Severity.Error)
			{
				this._file = file;
			}

			private static string GetMessage(ExtensionLibraryFile file)
			{
				string bitnessStr;
				switch(file.Bitness)
				{
					case Bitness.Bitness32: bitnessStr = "32-bit";
						break;
					case Bitness.Bitness64: bitnessStr = "64-bit";
						break;
					default: bitnessStr = "(error)";
						break;
				}

				// A file that is valid as either bitness but still not correct has the wrong
				// bitness for its slot, so the message names the expected bitness; otherwise the
				// file is treated as corrupted.
				if(file.IsCorrect32Bit || file.IsCorrect64Bit)
					return $"DLL with the game extension '{Path.GetFileName(file.FullName)}' doesn't have the expected bitness (should be {bitnessStr} DLL).";

				return $"DLL with the game extension '{Path.GetFileName(file.FullName)}' is corrupted (it's not valid 32-bit nor 64-bit DLL). ";
			}
		}

		public class InvalidSignatureError : ValidateError
		{
			public InvalidSignatureError() : base("One or more signature files are corrupted.", Severity.Error)
			{
			}
		}

		#region Implementation of IModContentStructureValidator

		/// <summary>
		/// Throws on a null folder. Every other problem becomes an entry in the returned result.
		/// </summary>
		public IValidateResult Validate(string contentFolder, IEnumerable<string> tags, ArmaWorkshopItemType type)
		{
			if (contentFolder == null) throw new ArgumentNullException(nameof(contentFolder));

			string rootAddonsDir = null;

			List<IValidateError> errors = new List<IValidateError>();
			var rootDir = new DirectoryInfo(contentFolder);
			// Only the root level is listed here; the deeper search happens in GetAllPbos and
			// ValidateAddonsDir.
			var filePaths = rootDir.EnumerateFiles("*", SearchOption.TopDirectoryOnly).Select(t => t.FullName).ToHashSet();
			var folderPaths = rootDir.EnumerateDirectories("*", SearchOption.TopDirectoryOnly).Select(t => t.FullName).ToHashSet();

			var allPbos = GetAllPbos(folderPaths, filePaths);

			bool isMod = allPbos.Any();

			// Any type other than Mod or Campaign returns with no errors, before any layout,
			// extension or signature check runs.
			if (type != ArmaWorkshopItemType.Mod && type != ArmaWorkshopItemType.Campaign)
				return new ValidateResult(errors);

				if(isMod)
				{
					// addons folder
					rootAddonsDir = ValidateAddonsDir(folderPaths, errors);

					// When there is no usable root Addons folder, every PBO found counts as
					// misplaced.
					if(errors.Any(err => err is NoAddonsDirError || err is AddonsDirNotInRootError))
					{
						// PBO not under addons folder
						errors.Add(new PBOsNotUnderAddonsError(allPbos));
					}
                    else
					{
                        // A PBO is flagged when its parent folder is not the root Addons folder,
                        // or when it lies directly in the root. For example, with root C:\m,
                        // C:\m\addons\a.pbo passes and C:\m\addons\sub\b.pbo is flagged.
                        string[] pbosNotInRoot = allPbos
                            .Where(
                                pbo => !string.Equals(Path.GetDirectoryName(pbo), rootAddonsDir, StringComparison.InvariantCultureIgnoreCase)
                                    || filePaths.Any(contentItem => string.Equals(contentItem, pbo, StringComparison.InvariantCultureIgnoreCase))
                            )
                            .ToArray();
                        if(pbosNotInRoot.Any())
						{
							// PBO not under addons folder
							errors.Add(new PBOsNotUnderAddonsError(pbosNotInRoot));
						}
					}
				}
				else
				{
					errors.Add(new NoPBOError());
				}

				// extensions
				var checker = new ExtensionLibrariesChecker();
				// Extension checks run whether or not any PBOs were found.
				var extlibsCheckResult = checker.Check(rootDir.FullName);
				if(extlibsCheckResult.AnyLibraries )
				{
					bool any32Bit = extlibsCheckResult.Any32Bit;
					bool any64Bit = extlibsCheckResult.Any64Bit;

					foreach(var lib in extlibsCheckResult.ExtensionLibraries)
					{
						foreach(var fileInfo in lib.Files)
						{
							// Each DLL of each extension library is checked on its own, so one
							// library can add several errors.
							if(!fileInfo.IsCorrect)
								errors.Add(new ExtensionDllCorruptedError(fileInfo));
						}
					}

	                // The pairing rule applies only when the mod ships both bitnesses; a mod with
	                // only 32-bit or only 64-bit DLLs is not asked for the other set.
	                if(any32Bit && any64Bit)
	                {
						var libs32NotHaving64 = extlibsCheckResult.ExtensionLibraries.Where(t => t.Has32Bit && !t.Has64Bit).Select(t => t.InvariantName).ToArray();
						if(libs32NotHaving64.Any())
						{
							errors.Add(new ExtensionMissingError(libs32NotHaving64, Bitness.Bitness64));
						}

						var libs64NotHaving32 = extlibsCheckResult.ExtensionLibraries.Where(t => t.Has64Bit && !t.Has32Bit).Select(t => t.InvariantName).ToArray();
						if(libs64NotHaving32.Any())
						{
							errors.Add(new ExtensionMissingError(libs64NotHaving32, Bitness.Bitness32));
						}
					}
				}

	                // DLLs that are not game extensions are still checked for corruption, even
	                // when no extension libraries exist.
	                foreach (var extensionLibraryFile in extlibsCheckResult.OtherLibraries)
	                {
		                if(!extensionLibraryFile.IsCorrect)
			                errors.Add(new DllCorruptedError(extensionLibraryFile));
	                }

			var sigChecker = new SignatureChecker();
			// Signatures are checked only when an addons folder exists directly under the root.
			if (!string.IsNullOrWhiteSpace(rootDir.FullName) && Directory.Exists(Path.Combine(rootDir.FullName, "addons")))
			{
				var sigCheck = sigChecker.Check(rootDir.FullName);
				bool anyError = false;
				if(sigCheck != null)
				{
					foreach(var pboFile in sigCheck.PboFiles)
					{
						// An invalid signature file on any PBO sets the flag, and only one
						// InvalidSignatureError is added however many are bad.
						anyError |= pboFile.SignatureFiles.Any(sigFile => !sigFile.IsValid);
					}
				}

				if(anyError)
				{
					errors.Add(new InvalidSignatureError());
				}
			}

			return new ValidateResult(errors);
		}

		#endregion

		/// <summary>
		/// Collects .pbo and .ebo files from every top-level folder at any depth, plus those lying
		/// directly in the root. The set removes duplicates.
		/// </summary>
		private static ISet<string> GetAllPbos(IEnumerable<string> folderPaths, IEnumerable<string> filePaths)
		{
			string[] patterns = { "*.pbo", "*.ebo" };
			var pbos = new HashSet<string>();
			folderPaths.Apply(folder => pbos.AddRange(FileSystemUtils.EnumerateFiles(folder, patterns, SearchOption.AllDirectories)));
			// Substring(1) turns "*.pbo" into ".pbo", and the extension is lowercased first, so
			// A.PBO in the root matches.
			pbos.AddRange(filePaths.Where(file => patterns.Select(p => p.Substring(1)).Contains(Path.GetExtension(file).ToLowerInvariant())));
			return pbos;
		}

		/// <summary>
		/// Returns the top-level folder named addons, ignoring case, or null after adding exactly
		/// one error.
		/// </summary>
		private static string ValidateAddonsDir(IEnumerable<string> folderPaths, List<IValidateError> errors)
		{
			var foldersList = folderPaths as IList<string> ?? folderPaths.ToList();
			// The trailing backslash is trimmed so that GetFileName still returns the folder name
			// rather than an empty string.
			string rootAddonsDir = foldersList.FirstOrDefault(folder => string.Equals(Path.GetFileName(folder.TrimEnd('\\')), "addons", StringComparison.InvariantCultureIgnoreCase));
			if(rootAddonsDir == null)
			{
				// An Addons folder found deeper inside any top-level folder gives the not-in-root
				// error; finding none anywhere gives the missing-folder error.
				if(foldersList.Any(dirItem => Directory.EnumerateDirectories(dirItem, "Addons", SearchOption.AllDirectories).Any()))
				{
					// Missing Addons folder in root directory
					errors.Add(new AddonsDirNotInRootError());
				}
				else
				{
					// Missing Addons folder
					errors.Add(new NoAddonsDirError());
				}
			}

			return rootAddonsDir;
		}
	}
}
