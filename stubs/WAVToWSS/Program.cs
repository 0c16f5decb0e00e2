// Stand-in for the game's WAV to WSS sound encoder (WAVToWSS.exe), which the sound tools start as
// WAVToWSS.exe [-d4|-d8] [-stereo] "<file.wav>" and WAVToWSS.exe -play "<file>". It does no audio coding:
// the .wss it writes beside the source is one header line naming the options it was given, followed by
// the source's bytes (WSSDecoder.exe reverses it). -play reads the file and plays nothing. Each command
// is recorded in WAVToWSS.log beside it. A missing or non-WAV input exits 1.
using System;
using System.IO;
using System.Linq;
using System.Text;

static class Program {
    static int Main(string[] args) {
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WAVToWSS.log"), string.Join(" ", args) + Environment.NewLine);
        var flags = args.Where(a => a.StartsWith("-")).ToArray();
        var source = args.LastOrDefault(a => !a.StartsWith("-"));
        if (source == null || !File.Exists(source)) {
            Console.Error.WriteLine("WAVToWSS: no input file");
            return 1;
        }
        var wav = File.ReadAllBytes(source);
        if (wav.Length < 12 || Encoding.ASCII.GetString(wav, 0, 4) != "RIFF" || Encoding.ASCII.GetString(wav, 8, 4) != "WAVE") {
            Console.Error.WriteLine("WAVToWSS: not a WAV file: " + source);
            return 1;
        }
        if (flags.Contains("-play")) {
            return 0;
        }
        var header = Encoding.ASCII.GetBytes("WSS stand-in " + string.Join(" ", flags) + "\n");
        File.WriteAllBytes(Path.ChangeExtension(source, ".wss"), header.Concat(wav).ToArray());
        return 0;
    }
}
