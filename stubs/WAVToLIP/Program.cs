// Stand-in for the lip-sync converter (WAVToLIP.exe) that 006 WAVToLIPGUI runs with one argument, the source .wav.
// It reads the PCM samples and writes <source>.lip beside it: one line per 1/25 s of sound, the time in seconds
// and how far the mouth opens (0-3, from the loudest sample of that slice). A missing or non-WAV source exits 1.
using System;
using System.Globalization;
using System.IO;
using System.Text;

static class Program {
    static int Main(string[] args) {
        if (args.Length < 1 || !File.Exists(args[0])) {
            Console.Error.WriteLine("WAVToLIP: no such source file");
            return 1;
        }
        var bytes = File.ReadAllBytes(args[0]);
        if (bytes.Length < 12 || Encoding.ASCII.GetString(bytes, 0, 4) != "RIFF" || Encoding.ASCII.GetString(bytes, 8, 4) != "WAVE") {
            Console.Error.WriteLine("WAVToLIP: not a WAV file");
            return 1;
        }
        int channels = 1, rate = 0, bits = 16, data = -1, dataLength = 0;
        for (int at = 12; at + 8 <= bytes.Length; ) {
            var id = Encoding.ASCII.GetString(bytes, at, 4);
            var size = BitConverter.ToInt32(bytes, at + 4);
            if (id == "fmt ") {
                channels = BitConverter.ToInt16(bytes, at + 10);
                rate = BitConverter.ToInt32(bytes, at + 12);
                bits = BitConverter.ToInt16(bytes, at + 22);
            } else if (id == "data") {
                data = at + 8;
                dataLength = Math.Min(size, bytes.Length - data);
                break;
            }
            at += 8 + size + (size & 1);
        }
        if (data < 0 || rate <= 0 || (bits != 8 && bits != 16)) {
            Console.Error.WriteLine("WAVToLIP: no 8 or 16 bit PCM data");
            return 1;
        }
        int frame = channels * bits / 8, slice = Math.Max(1, rate / 25), frames = dataLength / frame;
        var lip = new StringBuilder();
        for (int start = 0; start < frames; start += slice) {
            double peak = 0;
            for (int f = start; f < Math.Min(frames, start + slice); f++) {
                int at = data + f * frame;
                double v = bits == 8 ? (bytes[at] - 128) / 128.0 : BitConverter.ToInt16(bytes, at) / 32768.0;
                peak = Math.Max(peak, Math.Abs(v));
            }
            lip.AppendLine(string.Format(CultureInfo.InvariantCulture, "{0:0.000} {1}", (double) start / rate, (int) Math.Min(3, peak * 4)));
        }
        File.WriteAllText(Path.ChangeExtension(args[0], ".lip"), lip.ToString());
        Console.WriteLine("WAVToLIP: " + Path.ChangeExtension(args[0], ".lip"));
        return 0;
    }
}
