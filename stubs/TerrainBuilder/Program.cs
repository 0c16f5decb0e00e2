// Stand-in for the terrain editor (TerrainBuilder.exe), a window program that edits terrains. Here it writes the
// arguments and the folder it was started from into TerrainBuilder.log beside it and prints them; it exits 0, as the
// editor does once its window is closed.
using System;
using System.IO;

static class Program {
    static int Main(string[] args) {
        var line = Environment.CurrentDirectory + ": " + string.Join(" ", args);
        Console.WriteLine("TerrainBuilder " + line);
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TerrainBuilder.log"), line + Environment.NewLine);
        return 0;
    }
}
