// Stand-in for the Windows shell's explorer.exe (on the PATH through install/Windows/explorer.exe, and beside
// 012), which the folder buttons start to show a folder ("path") or a file in its folder ("/e,/select,path"). Here it records the folder it would show, and the selected file, in
// explorer.log beside it and exits 0, or 1 when that folder does not exist.
using System;
using System.IO;

static class Program {
    static int Main(string[] args) {
        var line = string.Join(" ", args).Trim();
        var select = line.StartsWith("/e,/select,", StringComparison.OrdinalIgnoreCase);
        var path = (select ? line.Substring(11) : line).Trim('"');
        var folder = select ? Path.GetDirectoryName(path) : path;
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "explorer.log"),
            folder + (select ? " select " + Path.GetFileName(path) : "") + Environment.NewLine);
        return Directory.Exists(folder) ? 0 : 1;
    }
}
