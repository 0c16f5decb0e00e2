using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography;
using System.Text.RegularExpressions;

namespace arma3_utils
{
    /// <summary>
    /// Static helpers that hash the game package archives of one content folder and write the sums
    /// to a file beside that folder.
    /// </summary>
    public class checkSum
    {
        private static string fileNameValue;

        public static string filename
        {
            get => fileNameValue;
            set => fileNameValue = value;
        }

        /// <summary>
        /// Returns a flat list where each file path is followed by its hash; errors are added as
        /// two entries, so the pairing still holds for the writer in store().
        /// </summary>
        public static List<string> generateFromDirectory(string pathToArma3, arma3Packages type, hashSumType returnType = hashSumType.md5)
        {
            // For arma3Packages.All this is empty, so target becomes the install dir plus a
            // trailing backslash and the whole install is searched.
            string path = @params.installSubDir(type);

            List<string> result = new List<string>();
            // basic check if install dir is available
            if (!system.bIsArma3InstallDir(pathToArma3))
            {
                result.Add("Error:");
                result.Add("Given directory does not contain a valid install of Arma 3");
                return result;
            }

            try
            {
                // generate target dir
                string target = pathToArma3 + "\\" + path;
                Console.WriteLine("working on: \"" + target + "\"");
                // filter pattern
                string[] pattern = { "*.pbo", "*.ebo" };
                // for each file extension do...
                foreach (var p in pattern)
                {
                    Console.WriteLine("Processing file with pattern: \"{0}\"", p);
                    // A failure for one pattern is recorded and the next pattern still runs, so a
                    // missing .pbo set does not hide .ebo results.
                    try
                    {
                        // for each result
                        foreach (var file in Directory.GetFiles(target, p, SearchOption.AllDirectories))
                        {
                            Console.WriteLine("Target: {0}", file);
                            // add it to the stringlist we gonna return
                            result.Add(file);
                            // generate hash sum of the file
                            string hash = get(file, returnType);
                            // add hash sum too the result
                            result.Add(hash);
                            // show us the results brother!
                            Console.Write("Result: {0}", hash);
                            // and go home
                            Console.WriteLine();
                        }

                    }
                    catch (Exception ex)
                    {
                        result.Add("Error with pattern: " + p);
                        result.Add(ex.Message);
                        ouch.showException(ex);
                    }
                }
            }
            catch (Exception e)
            {
                result.Add("Error:");
                result.Add(e.Message);
                ouch.showException(e);
            }
            return result;
        }

        /// <summary>
        /// Any value other than sha256 falls back to MD5.
        /// </summary>
        public static string get(string fileName, hashSumType returnType)
        {
            if (returnType == hashSumType.sha256)
            {
                return getSHA(fileName);
            }
            else
            {
                return getMD5(fileName);
            }
        }

        public static bool store(string pathToArma3, arma3Packages type, hashSumType returnType = hashSumType.md5)
        {
            string fileName;
            // installSubDir ends with a backslash, so the "_hashsum" suffix gets appended inside
            // the folder, e.g. "C:\\Arma 3\\Addons\\_hashsum.md5".
            string path = pathToArma3 + "\\" + @params.installSubDir(type);

            if (returnType == hashSumType.sha256)
            {
                fileName = path + "_hashsum.sha";
            }
            else
            {
                fileName = path + "_hashsum.md5";
            }


            // yes yes yes, we just override existing sums :P
            if (File.Exists(fileName))
            {
                try
                {
                    File.Delete(fileName);
                }
                catch (Exception e)
                {
                    ouch.showException(e);
                    return false;
                }
            }


            Console.WriteLine("Generate hash sum from {0}", path);
            // generate list of data we gonna store
            List<string> result = generateFromDirectory(pathToArma3, type, returnType);

            // n is for divide the parts of the data
            int n = 0;

            Console.WriteLine("Storing data to: '{0}'", fileName);
            // try to create a new file with name fileName
            try
            {
                // store the created file in a var
                using (StreamWriter stream = File.CreateText(fileName))
                {

                    stream.Write("{" + Environment.NewLine);
                    // Backslashes are doubled so the path reads as an escaped string in the
                    // output.
                    stream.Write("  \"source\", \"" + Regex.Replace(path, @"\\", @"\\") + "\"," + Environment.NewLine);
                    // Seconds since the Unix epoch in UTC, cast to Int32.
                    stream.Write("  \"timestamp\", \"{0}\"", (Int32)(DateTime.UtcNow.Subtract(new DateTime(1970, 1, 1))).TotalSeconds);

                    // for each line in our data do...
                    foreach (String s in result)
                    {
                        // n counts entries from 1: odd entries (file names) start a new line, even
                        // ones (hashes) follow on the same line after a comma, giving "file",
                        // "hash" per line.
                        if (!(++n % 2 == 0 || n == 0))
                        {
                            stream.Write(",{0}", Environment.NewLine);
                        }
                        else if (n != 0)
                        {
                            stream.Write(",");
                        }

                        // push the line to the file
                        stream.Write("  \"{0}\"", s.Replace(path, ""));
                    }
                    stream.Write(Environment.NewLine + "}");
                }
            }
            catch (Exception e)
            {
                ouch.showException(e);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Produces lowercase hex with no separators, two characters per byte: 32 for MD5, 64 for
        /// SHA-256.
        /// </summary>
        private static string formatHash(byte[] hashBytes)
        {
            // we don't want a seperator between the bytes, and we don't want it uppercase
            return BitConverter.ToString(hashBytes).Replace("-", string.Empty).ToLower();
        }

        private static string getMD5(string fileName)
        {
            byte[] hash;
            using (var stream = File.Open(fileName, FileMode.Open, FileAccess.Read))
            {
                // create a md5 instance
                var md5 = MD5.Create();
                // compute
                hash = md5.ComputeHash(stream);
            }
            return formatHash(hash);
        }
        private static string getSHA(string fileName)
        {
            byte[] hash;
            // Reads through a 1 MiB buffer, see bufferSize.
            using (BufferedStream stream = new BufferedStream(File.OpenRead(fileName), bufferSize))
            {
                // create a sha instance
                SHA256Managed sha256 = new SHA256Managed();
                // compute
                hash = sha256.ComputeHash(stream);
            }
            return formatHash(hash);
        }

        private static int bufferSize = 1024 * 1024;
    }
}
