// Stand-in for the game's WSS to WAV sound decoder (WSSDecoder.exe), started as WSSDecoder.exe "<file.wss>".
// It reads the .wss files written by the WAVToWSS stand-in (one header line, then the WAV's bytes) and
// writes the WAV beside the source. A missing input, or one without that header, exits 1.
using System;
using System.IO;
using System.Linq;
using System.Text;

static class Program {
    static int Main(string[] args) {
        var source = args.LastOrDefault();
        if (source == null || !File.Exists(source)) {
            Console.Error.WriteLine("WSSDecoder: no input file");
            return 1;
        }
        var wss = File.ReadAllBytes(source);
        var end = Array.IndexOf(wss, (byte)'\n');
        if (end < 0 || !Encoding.ASCII.GetString(wss, 0, end).StartsWith("WSS stand-in")) {
            Console.Error.WriteLine("WSSDecoder: not a WSS file: " + source);
            return 1;
        }
        File.WriteAllBytes(Path.ChangeExtension(source, ".wav"), wss.Skip(end + 1).ToArray());
        return 0;
    }
}
