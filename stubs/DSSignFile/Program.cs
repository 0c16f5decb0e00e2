// Stand-in for DSSignFile, the tools' addon signer, as the addon builder calls it:
//   DSSignFile <private key file> <file>
// writes "<file>.<key name>.bisign" beside the file. The signature here is the stand-in's own: the key
// name, a zero byte, then HMAC-SHA1 of the file's bytes keyed with the key file's bytes. A missing key or
// file writes to the error output and exits 1.
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

static class Program {
    static int Main(string[] args) {
        if (args.Length != 2) {
            Console.Error.WriteLine("usage: DSSignFile <private key> <file to sign>");
            return 1;
        }
        string key = args[0], file = args[1];
        foreach (var path in new[] { key, file }) {
            if (!File.Exists(path)) {
                Console.Error.WriteLine("File not found: " + path);
                return 1;
            }
        }
        var keyName = Path.GetFileNameWithoutExtension(key);
        byte[] signature;
        using (var hmac = new HMACSHA1(File.ReadAllBytes(key))) signature = hmac.ComputeHash(File.ReadAllBytes(file));
        var output = file + "." + keyName + ".bisign";
        using (var stream = File.Create(output)) {
            var name = Encoding.UTF8.GetBytes(keyName + "\0");
            stream.Write(name, 0, name.Length);
            stream.Write(signature, 0, signature.Length);
        }
        Console.WriteLine("Signed " + file + " -> " + output);
        return 0;
    }
}
