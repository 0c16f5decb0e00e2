using System;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;

namespace Utils
{
    /// <summary>
    /// Stamps the addon's metadata (author, dependency, time packed) into one top-level class of a
    /// config in text form, e.g. <c>class cfgMods { author="..."; timepacked="..."; };</c>. Values
    /// already there are replaced; a missing class or value is added.
    /// </summary>
    public class PBOMetaDataHelper
    {
        private readonly string _className;
        private string _content;

        public PBOMetaDataHelper(string content, string className)
        {
            if (string.IsNullOrEmpty(className)) throw new ArgumentException("className");
            _content = content ?? "";
            _className = className;
        }

        /// <summary>Replaces the config text with the given bytes (UTF-8, with or without BOM).</summary>
        public PBOMetaDataHelper Load(byte[] content)
        {
            _content = new UTF8Encoding(false).GetString(content).TrimStart('\uFEFF');
            return this;
        }

        /// <summary>
        /// Sets the author. When the config already names another author, resolve(configName,
        /// newName) chooses the one kept.
        /// </summary>
        public PBOMetaDataHelper SetAuthor(string author, Func<string, string, string> resolve)
        {
            var existing = GetValue("author");
            if (existing != null && existing != author)
            {
                author = resolve(existing, author);
            }
            SetValue("author", author ?? "");
            return this;
        }

        /// <summary>Sets the dependency; an empty one leaves the config as it is.</summary>
        public PBOMetaDataHelper SetDependency(string dependency)
        {
            if (!string.IsNullOrEmpty(dependency)) SetValue("dependency", dependency);
            return this;
        }

        /// <summary>Stamps the current time (UTC, seconds since 1970).</summary>
        public PBOMetaDataHelper SaveTime()
        {
            SetValue("timepacked", DateTimeOffset.UtcNow.ToUnixTimeSeconds().ToString(CultureInfo.InvariantCulture));
            return this;
        }

        public string GetResult()
        {
            return _content;
        }

        private string GetValue(string key)
        {
            int open, close;
            if (!FindClass(out open, out close)) return null;
            var m = EntryRegex(key).Match(_content.Substring(open + 1, close - open - 1));
            return m.Success ? m.Groups["v"].Value.Replace("\"\"", "\"") : null;
        }

        private void SetValue(string key, string value)
        {
            int open, close;
            var entry = string.Format("{0}=\"{1}\";", key, value.Replace("\"", "\"\""));
            if (!FindClass(out open, out close))
            {
                _content = _content.TrimEnd() + (_content.Trim().Length > 0 ? "\r\n" : "") +
                           "class " + _className + "\r\n{\r\n\t" + entry + "\r\n};\r\n";
                return;
            }
            var body = _content.Substring(open + 1, close - open - 1);
            var m = EntryRegex(key).Match(body);
            body = m.Success
                ? body.Substring(0, m.Index) + entry + body.Substring(m.Index + m.Length)
                : body.TrimEnd() + "\r\n\t" + entry + "\r\n";
            _content = _content.Substring(0, open + 1) + body + _content.Substring(close);
        }

        private static Regex EntryRegex(string key)
        {
            return new Regex(@"(?<![\w.])" + key + @"\s*=\s*""(?<v>(?:[^""]|"""")*)""\s*;", RegexOptions.IgnoreCase);
        }

        /// <summary>
        /// Finds the braces of the class at the top level of the config, skipping strings and nested
        /// classes.
        /// </summary>
        private bool FindClass(out int open, out int close)
        {
            open = close = -1;
            var header = new Regex(@"\Gclass\s+" + Regex.Escape(_className) + @"\s*(:\s*\w+\s*)?\{", RegexOptions.IgnoreCase);
            int depth = 0;
            bool inString = false;
            for (int i = 0; i < _content.Length; i++)
            {
                char c = _content[i];
                if (c == '"') inString = !inString;
                if (inString) continue;
                if (depth == 0 && open < 0 && (i == 0 || !char.IsLetterOrDigit(_content[i - 1])))
                {
                    var m = header.Match(_content, i);
                    if (m.Success)
                    {
                        open = i + m.Length - 1;
                        i = open;
                        depth = 1;
                        continue;
                    }
                }
                if (c == '{') depth++;
                else if (c == '}' && --depth == 0 && open >= 0)
                {
                    close = i;
                    return true;
                }
            }
            return false;
        }
    }
}
