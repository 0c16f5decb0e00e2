/*
 * String extension helpers for normalising, slicing, casing, bool parsing, RSA encryption tied to
 * a named key container, substring tests and file-system probes. Clean (lowercase plus trim, null
 * to "") underlies IsNullOrEmpty, ToBool and CleanSplit, so those ignore case and surrounding
 * whitespace. Every path test goes through GetPathType. The size helpers build on IsFile,
 * IsDirectory and GetFileSize.
 */
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;

namespace LibCommon.Extension_methods
{
    public static class StringExtensionMethods
    {
        private enum PathType
        {
            Directory,
            File,
            Unknown
        }

        private static readonly log4net.ILog _log = log4net.LogManager.GetLogger("");

        public static string Clean(this string input)
        {
            // Null maps to "" instead of throwing, which is what lets IsNullOrEmpty and ToBool
            // accept null.
            return input?.ToLower().Trim() ?? "";
        }

        public static string GetLast(this string input, int tailLength)
        {
            // A tailLength equal to or longer than the string returns it unchanged;
            // "abc".GetLast(1) gives "c".
            return tailLength < input.Length ? input.Substring(input.Length - tailLength) : input;
        }

        public static string GetFirst(this string input, int truncLength)
        {
            // Mirrors GetLast from the start: "abc".GetFirst(2) gives "ab", and "abc".GetFirst(5)
            // gives "abc".
            return truncLength < input.Length ? input.Substring(0, truncLength) : input;
        }

        public static string AddQuote(this string value)
        {
            return $"\"{value}\"";
        }

        public static string ToUpperFirstLetter(this string value)
        {
            // An empty string is returned as is, and only the first character changes: "hello
            // world" becomes "Hello world".
            if (value.Length <= 0)
                return value;
            var charArray = value.ToCharArray();
            charArray[0] = Char.ToUpper(charArray[0]);
            return new string(charArray);
        }

        public static bool ToBool(this string value, bool defaultValue = false)
        {
            // The value is cleaned before comparing, so " TRUE " and "2" count as true; any other
            // value yields defaultValue.
            var boolKeys = new[] {"true", "1", "2"};
            return boolKeys.Any(item => value.Clean() == item) ||
                   defaultValue;
        }

        public static string ToUpperTitle(this string input)
        {
            var array = input.Split(' ');
            // Words shorter than three characters keep their case: "the end of it" becomes "The
            // End of it". Consecutive spaces give empty entries that are rejoined unchanged.
            for (var i = 0; i < array.Length; i++)
                if (array[i].Length >= 3) array[i] = array[i].ToUpperFirstLetter();
            return string.Join(" ", array);
        }

        public static string CleanSplit(this string input, char delimiter)
        {
            // Only the second segment is returned, lowercased by Clean: "Key=Value" with '=' gives
            // "value", and a string without the delimiter gives "".
            var array = input.Clean().Split(new[] {delimiter});
            return array.Length < 2 ? "" : array[1];
        }

        public static bool IsNullOrEmpty(this string value)
        {
            // Because Clean maps null to "", the first test already covers null, and a
            // whitespace-only string counts as empty.
            return value.Clean() == "" || string.IsNullOrEmpty(value);
        }

        #region Encrypt/Decrypt

        public static string Encrypt(this string stringToEncrypt, string key)
        {
            if (string.IsNullOrEmpty(stringToEncrypt))
            {
                throw new ArgumentException("An empty string value cannot be encrypted.");
            }

            if (string.IsNullOrEmpty(key))
            {
                throw new ArgumentException("Cannot encrypt using an empty key. Please supply an encryption key.");
            }

            // The key string names a CSP key container. The first use creates the RSA key pair,
            // PersistKeyInCsp keeps it, and Decrypt finds it again under the same name.
            var cspp = new CspParameters {KeyContainerName = key};

            var rsa = new RSACryptoServiceProvider(cspp) {PersistKeyInCsp = true};

            // The second argument selects OAEP padding, and Decrypt must use the same setting.
            var bytes = rsa.Encrypt(Encoding.UTF8.GetBytes(stringToEncrypt), true);

            // Output is dash-separated hex, so bytes 0x0A, 0xFF become "0A-FF", which is the form
            // Decrypt parses.
            return BitConverter.ToString(bytes);
        }

        public static string Decrypt(this string stringToDecrypt, string key)
        {
            var result = string.Empty;

            if (string.IsNullOrEmpty(stringToDecrypt))
            {
                throw new ArgumentException("An empty string value cannot be encrypted.");
            }

            if (string.IsNullOrEmpty(key))
            {
                throw new ArgumentException("Cannot decrypt using an empty key. Please supply a decryption key.");
            }

            try
            {
                var cspp = new CspParameters {KeyContainerName = key};

                var rsa = new RSACryptoServiceProvider(cspp) {PersistKeyInCsp = true};

                var decryptArray = stringToDecrypt.Split(new[] {"-"}, StringSplitOptions.None);
                // Each dash-separated pair is parsed as hex, so "0A-FF" becomes {10, 255}.
                var decryptByteArray = Array.ConvertAll(decryptArray, (s => Convert.ToByte(Byte.Parse(s, System.Globalization.NumberStyles.HexNumber))));


                var bytes = rsa.Decrypt(decryptByteArray, true);

                result = Encoding.UTF8.GetString(bytes);
            }
            catch (Exception ex)
            {
                // Any failure here, such as bad hex or a key container that cannot decrypt the
                // data, is only logged, and an empty string is returned.
                _log.ErrorFormat(ex.Message);
            }

            return result;
        }

        #endregion

        #region Contains

        public static bool ContainsAny(this string input, string[] stringList)
        {
            return stringList.Any(str => input.Contains(str));
        }
        public static bool ContainsAny(this string input, char[] charList)
        {
            return charList.Any(character => input.Contains(character.ToString()));
        }
        #endregion

        public static string Truncate(this string input, int maxLength = 64, string suffix = "...")
        {
            // If maxLength is not positive or is no larger than the suffix, the input comes back
            // untouched.
            if (maxLength <= 0) return input;
            if (maxLength - suffix.Length <= 0) return input;

            // A 70-character input with maxLength 64 keeps 61 characters, trims trailing spaces
            // from them and adds "...", so the result is at most 64 characters.
            return input == null || input.Length <= maxLength
                ? input
                : input.Substring(0, maxLength - suffix.Length).TrimEnd() + suffix;
        }

        public static FileInfo ToFileInfo(this string value)
        {
            try
            {
                // A path that is not an existing file leads to new FileInfo(""), which throws
                // ArgumentException; the catch shows the message and stack trace in a dialog, then
                // rethrows.
                return value.IsFile() ? new FileInfo(value) : new FileInfo("");
            }
            catch (Exception e)
            {
                System.Windows.Forms.MessageBox.Show(e.Message + Environment.NewLine + e.StackTrace);
                throw;
            }
        }

        public static DirectoryInfo ToDirectoryInfo(this string value)
        {
            // For a non-directory, new DirectoryInfo("") throws ArgumentException, and nothing
            // here catches it.
            return value.IsDirectory() ? new DirectoryInfo(value) : new DirectoryInfo("");
        }

        #region Files

        public static string GetFormattedFileSize(this string filePath)
        {
            double size = filePath.GetFileSize();
            string[] sizes = { "B", "KB", "MB", "GB" };
            int order = 0;
            // Divides by 1024 until the value drops below 1024 or reaches GB: 5,242,880 bytes
            // gives 5120 KB, then 5 MB. The format rounds to a whole number, so 1600 bytes shows
            // as "2 KB".
            while (size >= 1024 && order + 1 < sizes.Length)
            {
                order++;
                size = size / 1024;
            }

            return $"{size:0} {sizes[order]}";
        }

        /// <summary>
        /// File is checked before directory; a path that exists as neither gives Unknown.
        /// </summary>
        private static PathType GetPathType(this string path)
        {
            if (File.Exists(path))
                return PathType.File;

            if (Directory.Exists(path))
                return PathType.Directory;

            return PathType.Unknown;
        }

        public static bool IsDirectory(this string path)
        {
            return path.GetPathType() == PathType.Directory;
        }

        public static bool IsFile(this string path)
        {
            return path.GetPathType() == PathType.File;
        }

        public static bool IsValidFile(this string path)
        {
            return path.IsFile();
        }

        internal static double GetFileSize(this string filePath)
        {
            // Size in bytes; FileInfo.Length throws FileNotFoundException for a missing file.
            return new FileInfo(filePath).Length;
        }

        public static double GetDirectorySize(this string path)
        {
            // -1 marks a path that is not a directory. Otherwise the result is the byte total of
            // every file in all nested folders.
            if (!path.IsDirectory())
                return -1;

            var files = Directory.GetFiles(path, "*.*", SearchOption.AllDirectories);
            return files.Sum(file => file.GetFileSize());
        }

        #endregion
    }
}
