// Stand-in for DSSignFile, the tools' addon signer, as the addon builder calls it:
//   DSSignFile <private key file> <file>
// writes "<file>.<key name>.bisign" beside the file, in the layout that Utils' SignatureChecker reads: the
// key name, a zero byte, the length of the key blob and the blob (8 zero bytes, "RSA1", the SHA-1 of the key
// file), then the stand-in's own signature: HMAC-SHA1 of the file's bytes keyed with the key file's bytes.
// A missing key or file writes to the error output and exits 1.
using System;
using System.IO;
using System.Linq;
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
        var keyBytes = File.ReadAllBytes(key);
        byte[] signature, blob;
        using (var hmac = new HMACSHA1(keyBytes)) signature = hmac.ComputeHash(File.ReadAllBytes(file));
        using (var sha1 = SHA1.Create()) blob = new byte[8].Concat(Encoding.ASCII.GetBytes("RSA1")).Concat(sha1.ComputeHash(keyBytes)).ToArray();
        var output = file + "." + keyName + ".bisign";
        using (var writer = new BinaryWriter(File.Create(output))) {
            writer.Write(Encoding.UTF8.GetBytes(keyName + "\0"));
            writer.Write(blob.Length);
            writer.Write(blob);
            writer.Write(signature);
        }
        Console.WriteLine("Signed " + file + " -> " + output);
        return 0;
    }
}
