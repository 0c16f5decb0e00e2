// Stand-in for the licence tool that LibCommon's Tools.Launcher.ShowLicense starts ("/tool=<name> /mode=license").
// It always refuses: it writes no licence key and exits non-zero, so every licence check stays unpassed.
using System;

static class Program {
    static int Main(string[] args) {
        Console.Error.WriteLine("Licence refused: " + string.Join(" ", args));
        return 1;
    }
}
