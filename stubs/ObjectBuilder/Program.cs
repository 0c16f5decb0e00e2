// Stand-in for the object editor (ObjectBuilder.exe), a window program that edits 3D models. Here it writes the
// arguments and the folder it was started from into ObjectBuilder.log beside it and prints them; it exits 0, as the
// editor does once its window is closed.
using System;
using System.IO;

static class Program {
    static int Main(string[] args) {
        var line = Environment.CurrentDirectory + ": " + string.Join(" ", args);
        Console.WriteLine("ObjectBuilder " + line);
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ObjectBuilder.log"), line + Environment.NewLine);
        return 0;
    }
}
