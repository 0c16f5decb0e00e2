// Stand-in for the suite's texture viewer (TexView.exe), a window program that shows the texture it is given.
// Here it records each file it is asked to open in TexView.log beside it and exits 0, or 1 when the file is missing.
using System;
using System.IO;

static class Program {
    static int Main(string[] args) {
        var file = string.Join(" ", args).Trim().Trim('"');
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TexView.log"), file + Environment.NewLine);
        return File.Exists(file) ? 0 : 1;
    }
}
