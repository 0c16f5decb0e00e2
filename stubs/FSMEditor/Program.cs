// Stand-in for the suite's FSM editor (FSMEditor.exe), a window program that edits the state-machine file it is
// given. Here it reads that file (or starts an empty one when it is missing), writes what it opened into
// FSMEditor.log beside it and prints it; it exits 0, as the editor does once its window is closed.
using System;
using System.IO;

static class Program {
    static int Main(string[] args) {
        var file = args.Length > 0 ? args[0] : "";
        var line = File.Exists(file) ? $"open {file} ({File.ReadAllLines(file).Length} lines)" : $"new {file}";
        Console.WriteLine("FSMEditor " + line);
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FSMEditor.log"), line + Environment.NewLine);
        return 0;
    }
}
