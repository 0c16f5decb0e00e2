// Stand-in for the game's update helper (Arma3GU.exe) that 011 copies into the game folder after an update. Here it
// prints the folder it runs from and the branch named by branch_override.txt there ("main" when there is none).
using System;
using System.IO;

static class Program {
    static int Main() {
        var dir = AppDomain.CurrentDomain.BaseDirectory;
        var file = Path.Combine(dir, "branch_override.txt");
        Console.WriteLine($"Arma3GU {dir} branch {(File.Exists(file) ? File.ReadAllText(file).Trim() : "main")}");
        return 0;
    }
}
