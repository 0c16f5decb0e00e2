/*
 * Reads and writes INI-style profile files by scanning their text lines, with no state kept
 * between calls, so each call reads the file again. The wide reader walks the lines, tracking the
 * last section header, and returns the first matching key. The narrow reader wraps it to fill a
 * caller's StringBuilder with a copy cut to the buffer size. The writer loads every line, finds
 * the first matching section's span and the last matching key inside it, edits the list, then
 * rewrites the whole file.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace Microsoft.OneCode.Utilities {
    /// <summary>
    /// The Windows profile (INI) calls, read and written in managed code: sections and keys match
    /// without regard to case, values are trimmed and lose their surrounding quotes, a missing
    /// entry gives the default, and a write creates the file, section and key it needs.
    /// </summary>
    public static partial class NativeMethods {
        public static string GetPrivateProfileStringW(string appName, string keyName, string fileName, string defaultValue) {
            // A missing file is not an error: the default comes back unchanged, which may be null.
            if (!File.Exists(fileName)) return defaultValue;
            string section = null;
            foreach (var raw in File.ReadAllLines(fileName)) {
                var line = raw.Trim();
                if (line.StartsWith("[") && line.EndsWith("]")) {
                    // Lines before any header have a null section, so they match only when appName
                    // is null.
                    section = line.Substring(1, line.Length - 2).Trim();
                    continue;
                }
                var eq = line.IndexOf('=');
                // Lines without '=' or starting with '=' are skipped; a key in a later section
                // with the same name can still match.
                if (eq <= 0 || !string.Equals(section, appName, StringComparison.OrdinalIgnoreCase)) continue;
                if (!string.Equals(line.Substring(0, eq).Trim(), keyName, StringComparison.OrdinalIgnoreCase)) continue;
                var value = line.Substring(eq + 1).Trim();
                // Quotes go only when both ends hold the same mark: 'x' gives x, while "x' stays
                // as it is.
                if (value.Length >= 2 && (value[0] == '"' || value[0] == '\'') && value[value.Length - 1] == value[0])
                    value = value.Substring(1, value.Length - 2);
                return value;
            }
            return defaultValue;
        }

        public static uint GetPrivateProfileStringA(string appName, string keyName, string defaultValue,
            StringBuilder returnedString, uint size, string fileName) {
            var value = GetPrivateProfileStringW(appName, keyName, fileName, defaultValue ?? "");
            // The cut leaves room for a terminator: size 5 with "abcdefg" gives "abcd" and returns
            // 4; size 0 leaves the value whole.
            if (size > 0 && value.Length >= size) value = value.Substring(0, (int) size - 1);
            returnedString.Clear().Append(value);
            return (uint) value.Length;
        }

        public static bool WritePrivateProfileStringW(string appName, string keyName, string value, string fileName) {
            try {
                var lines = File.Exists(fileName) ? File.ReadAllLines(fileName).ToList() : new List<string>();
                // sectionEnd starts at the line count, so a section that runs to the end of the
                // file ends there.
                int sectionStart = -1, sectionEnd = lines.Count, keyLine = -1;
                for (int i = 0; i < lines.Count; i++) {
                    var line = lines[i].Trim();
                    if (line.StartsWith("[") && line.EndsWith("]")) {
                        // The first header after the matching one closes the section, so later
                        // sections of the same name are never examined.
                        if (sectionStart >= 0) { sectionEnd = i; break; }
                        if (string.Equals(line.Substring(1, line.Length - 2).Trim(), appName, StringComparison.OrdinalIgnoreCase))
                            sectionStart = i;
                        continue;
                    }
                    var eq = line.IndexOf('=');
                    if (sectionStart >= 0 && eq > 0 &&
                        string.Equals(line.Substring(0, eq).Trim(), keyName, StringComparison.OrdinalIgnoreCase))
                        keyLine = i;
                }
                if (keyName == null) {
                    // A null key removes the whole section.
                    if (sectionStart >= 0) lines.RemoveRange(sectionStart, sectionEnd - sectionStart);
                } else if (value == null) {
                    // A null value deletes the key line and leaves the rest of the section.
                    if (keyLine >= 0) lines.RemoveAt(keyLine);
                } else if (keyLine >= 0) {
                    // The rewritten line loses the key's original spacing, case and quotes.
                    lines[keyLine] = $"{keyName}={value}";
                } else if (sectionStart >= 0) {
                    var at = sectionEnd;
                    while (at > sectionStart + 1 && lines[at - 1].Trim() == "") at--;
                    lines.Insert(at, $"{keyName}={value}");
                } else {
                    // With no such section, a new one is appended at the end with its single key.
                    lines.Add($"[{appName}]");
                    lines.Add($"{keyName}={value}");
                }
                File.WriteAllLines(fileName, lines);
                return true;
            } catch (Exception) {
                // Any read or write exception turns into false rather than reaching the caller.
                return false;
            }
        }
    }
}
