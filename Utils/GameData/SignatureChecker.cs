using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using Utils.IO;

namespace Utils.GameData
{
    /// <summary>
    /// A signature file beside a package: "name.pbo.keyname.bisign".
    /// </summary>
    public class SignatureFile
    {
        public SignatureFile(string fullName, bool isValid)
        {
            FullName = fullName;
            IsValid = isValid;
        }

        public string FullName { get; private set; }
        public bool IsValid { get; private set; }
    }

    public class SignedPboFile
    {
        public SignedPboFile(string fullName, IList<SignatureFile> signatureFiles)
        {
            FullName = fullName;
            SignatureFiles = signatureFiles;
        }

        public string FullName { get; private set; }
        public IList<SignatureFile> SignatureFiles { get; private set; }
    }

    public class SignatureCheckResult
    {
        public SignatureCheckResult(IList<SignedPboFile> pboFiles)
        {
            PboFiles = pboFiles;
        }

        public IList<SignedPboFile> PboFiles { get; private set; }
    }

    /// <summary>
    /// Checks the signature files of the packages in the content's addons folder. A signature file
    /// is valid when it holds the name of the key it was made with (the part of its file name
    /// between the package name and ".bisign"), zero-terminated, followed by that key: a length
    /// and an RSA public key blob of that length.
    /// </summary>
    public class SignatureChecker
    {
        public SignatureCheckResult Check(string rootDir)
        {
            var addons = Path.Combine(rootDir, "addons");
            var pbos = FileSystemUtils.EnumerateFiles(addons, new[] { "*.pbo", "*.ebo" }, SearchOption.TopDirectoryOnly);
            return new SignatureCheckResult(pbos.Select(pbo => new SignedPboFile(pbo,
                FileSystemUtils.EnumerateFiles(addons, new[] { Path.GetFileName(pbo) + ".*.bisign" }, SearchOption.TopDirectoryOnly)
                    .Select(sig => new SignatureFile(sig, IsValidSignatureFile(sig, KeyNameOf(pbo, sig))))
                    .ToList())).ToList());
        }

        private static string KeyNameOf(string pbo, string signatureFile)
        {
            var name = Path.GetFileName(signatureFile);
            var start = Path.GetFileName(pbo).Length + 1;
            return name.Substring(start, name.Length - start - ".bisign".Length);
        }

        private static bool IsValidSignatureFile(string path, string keyName)
        {
            var data = File.ReadAllBytes(path);
            var nameEnd = Array.IndexOf(data, (byte)0);
            if (nameEnd < 0 || Encoding.ASCII.GetString(data, 0, nameEnd) != keyName || nameEnd + 5 > data.Length) return false;
            var keyLength = BitConverter.ToInt32(data, nameEnd + 1);
            var keyStart = nameEnd + 5;
            return keyLength >= 20 && keyStart + keyLength <= data.Length && Encoding.ASCII.GetString(data, keyStart + 8, 4) == "RSA1";
        }
    }
}
