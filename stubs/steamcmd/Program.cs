// Stand-in for Steam's console client (steamcmd.exe), which logs in to Steam and downloads a game into a folder.
// Here it runs the commands it is given in order (+login user pass, +set_steam_guard_code C, +force_install_dir D,
// +app_update ID [-beta B [-betapassword P]] [validate], +app_info_print ID, +logoff, +quit) and prints lines shaped
// like the client's. A user's first login from this folder asks for the Steam Guard code on its input (5 letters
// or digits) unless +set_steam_guard_code (before or after +login) gave one; the user is then remembered in
// config/loginusers.txt. The files of an app come from content/<ID>/ beside it (none if that folder is missing):
// app_update copies them into the install folder with a progress line per file and writes
// steamapps/appmanifest_<ID>.acf there. An unknown command, a missing login or install folder prints an ERROR line;
// STEAMCMD_STEP_MS sets the pause per step (100 ms).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;

static class Program {
    static readonly string Home = AppDomain.CurrentDomain.BaseDirectory;
    static readonly int StepMs = int.TryParse(Environment.GetEnvironmentVariable("STEAMCMD_STEP_MS"), out var ms) ? ms : 100;
    static string _user, _installDir, _guardCode;

    static int Main(string[] args) {
        Say("Steam Console Client (c) stand-in");
        Say("-- type 'quit' to exit --");
        var commands = new List<List<string>>();
        foreach (var a in args) {
            if (a.StartsWith("+")) commands.Add(new List<string> { a });
            else if (commands.Count > 0) commands.Last().Add(a);
            else return Fail($"Unknown argument '{a}'");
        }
        // Its callers give the guard code after +login: it is taken before any command runs.
        _guardCode = commands.LastOrDefault(c => c[0] == "+set_steam_guard_code" && c.Count == 2)?[1];
        foreach (var c in commands) {
            var rc = Run(c[0].Substring(1).ToLowerInvariant(), c.Skip(1).ToList());
            if (rc != 0) return rc;
            if (c[0] == "+quit") break;
        }
        return 0;
    }

    static int Run(string command, List<string> a) {
        switch (command) {
            case "set_steam_guard_code" when a.Count == 1: return 0;
            case "login" when a.Count == 2: return Login(a[0], a[1]);
            case "force_install_dir" when a.Count == 1: _installDir = a[0]; return 0;
            case "app_update" when a.Count >= 1: return Update(a[0], a.Skip(1).ToList());
            case "app_info_print" when a.Count == 1:
                var content = Path.Combine(Home, "content", a[0]);
                Say($"AppID : {a[0]}, files : {(Directory.Exists(content) ? Directory.GetFiles(content, "*", SearchOption.AllDirectories).Length : 0)}");
                return 0;
            case "logoff": if (_user != null) Say($"Logging off user '{_user}'"); _user = null; return 0;
            case "quit": Say("Unloading Steam API...OK"); return 0;
        }
        return Fail($"Unknown command '+{command}' with {a.Count} argument(s): {string.Join(" ", a)}");
    }

    static int Login(string user, string password) {
        if (user == "" || password == "") return Fail("Login Failure: Invalid Password");
        Say($"Logging in user '{user}' to Steam Public...");
        var known = Path.Combine(Home, "config", "loginusers.txt");
        var users = File.Exists(known) ? File.ReadAllLines(known).ToList() : new List<string>();
        if (!users.Contains(user)) {
            var code = _guardCode;
            if (code == null) {
                Say("This computer has not been authenticated for your account using Steam guard mobile authenticator.");
                Console.Write("Two-factor code:");
                Console.Out.Flush();
                code = Console.ReadLine() ?? "";
            }
            code = code.Trim();
            if (code.Length != 5 || !code.All(char.IsLetterOrDigit)) return Fail($"Invalid Login Auth Code '{code}'");
            Directory.CreateDirectory(Path.GetDirectoryName(known));
            File.AppendAllText(known, user + Environment.NewLine);
        }
        _user = user;
        Say($"Logged in OK as '{user}'");
        return 0;
    }

    static int Update(string appId, List<string> options) {
        if (_user == null) return Fail("Not logged on");
        if (string.IsNullOrEmpty(_installDir)) return Fail("No install folder (+force_install_dir)");
        string beta = "public", betaPassword = null;
        bool validate = false;
        for (int i = 0; i < options.Count; i++) {
            if (options[i] == "-beta" && i + 1 < options.Count) beta = options[++i];
            else if (options[i] == "-betapassword" && i + 1 < options.Count) betaPassword = options[++i];
            else if (options[i] == "validate") validate = true;
            else return Fail($"Unknown option '{options[i]}' of +app_update");
        }
        if ((beta == "legacy" || beta == "rc") && string.IsNullOrEmpty(betaPassword)) return Fail($"Branch '{beta}' needs -betapassword");
        var source = Path.Combine(Home, "content", appId);
        var files = Directory.Exists(source) ? Directory.GetFiles(source, "*", SearchOption.AllDirectories) : new string[0];
        long total = files.Sum(f => new FileInfo(f).Length), done = 0;
        if (validate) Step($" Update state (0x5) validating, progress: 0.00 (0 / {total})");
        Step($" Update state (0x11) preallocating, progress: 0.00 (0 / {total})");
        foreach (var f in files) {
            var target = Path.Combine(_installDir, f.Substring(source.Length + 1));
            Directory.CreateDirectory(Path.GetDirectoryName(target));
            File.Copy(f, target, true);
            done += new FileInfo(f).Length;
            Step($" Update state (0x61) downloading, progress: {(100.0 * done / Math.Max(total, 1)).ToString("0.00", System.Globalization.CultureInfo.InvariantCulture)} ({done} / {total})");
        }
        var manifest = Path.Combine(_installDir, "steamapps", $"appmanifest_{appId}.acf");
        Directory.CreateDirectory(Path.GetDirectoryName(manifest));
        File.WriteAllText(manifest, $"\"AppState\"\n{{\n\t\"appid\"\t\t\"{appId}\"\n\t\"SizeOnDisk\"\t\t\"{total}\"\n" +
                                    $"\t\"BetaKey\"\t\t\"{beta}\"\n\t\"installdir\"\t\t\"{_installDir}\"\n}}\n");
        Say($"Success! App '{appId}' fully installed.");
        return 0;
    }

    static void Step(string line) {
        Thread.Sleep(StepMs);
        Say(line);
    }

    static int Fail(string message) {
        Say("ERROR! " + message);
        return 1;
    }

    static void Say(string line) {
        Console.WriteLine(line);
        Console.Out.Flush();
    }
}
