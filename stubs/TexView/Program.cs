// Stand-in for TexView, the texture viewer the launcher (004) starts from its ImageToPAA folder. It records
// its working folder and arguments in TexView.log beside itself and exits 0.
using System;
using System.IO;

static class Program {
    static int Main(string[] args) {
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TexView.log"),
            Environment.CurrentDirectory + "|" + string.Join(" ", args) + Environment.NewLine);
        return 0;
    }
}
