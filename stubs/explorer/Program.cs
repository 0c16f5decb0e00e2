// Stand-in for the Windows file manager (explorer.exe), which the parts start to show a folder or a file.
// It is started through install/Windows/explorer.exe on the PATH (stubs/launched/onpath.sh). It records
// the arguments it was given in explorer.log beside itself and exits 0.
using System;
using System.IO;

static class Program {
    static int Main(string[] args) {
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "explorer.log"),
            string.Join(" ", args) + Environment.NewLine);
        return 0;
    }
}
