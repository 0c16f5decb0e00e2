// Stand-in for the Windows registry editor's export (regedit.exe /e FILE KEY), which the launcher (004) uses to
// export its settings. It is started through install/Windows/regedit.exe on the PATH (stubs/launched/onpath.sh).
// It writes the key, its values (strings and numbers) and its subkeys as a .reg text file; a missing key exits 1
// and writes nothing.
using System;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.Win32;

static class Program {
    static int Main(string[] args) {
        if (args.Length != 3 || !args[0].Equals("/e", StringComparison.OrdinalIgnoreCase)) return 2;
        var path = args[2].Trim('"');
        var hive = path.Split('\\')[0].ToUpperInvariant();
        var root = hive == "HKEY_CURRENT_USER" ? Registry.CurrentUser : hive == "HKEY_LOCAL_MACHINE" ? Registry.LocalMachine : null;
        using (var key = root?.OpenSubKey(path.Substring(hive.Length).TrimStart('\\'))) {
            if (key == null) return 1;
            var text = new StringBuilder("Windows Registry Editor Version 5.00\r\n");
            Write(key, path, text);
            File.WriteAllText(args[1].Trim('"'), text.ToString(), Encoding.Unicode);
        }
        return 0;
    }

    static void Write(RegistryKey key, string path, StringBuilder text) {
        text.Append($"\r\n[{path}]\r\n");
        foreach (var name in key.GetValueNames()) {
            var value = key.GetValue(name);
            var data = value is int i ? $"dword:{i:x8}" : $"\"{value.ToString().Replace("\\", "\\\\").Replace("\"", "\\\"")}\"";
            text.Append(name == "" ? "@" : $"\"{name}\"").Append('=').Append(data).Append("\r\n");
        }
        foreach (var sub in key.GetSubKeyNames().OrderBy(n => n))
            using (var child = key.OpenSubKey(sub))
                Write(child, path + "\\" + sub, text);
    }
}
