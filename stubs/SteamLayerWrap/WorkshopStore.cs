// Stand-in for the native Steam layer under 020_SteamLayerWrap: the Steam client is "running" when
// its data folder exists ($STEAM_STANDIN_DIR, else "steam" beside the program). Each workshop item is
// a folder items/<id>/ holding item.txt (title=, description=, tags= comma-separated, visibility=,
// author=), content/ (the last uploaded content) and changenotes.txt. account.txt (name=, id=)
// names the signed-in user; previews/<handle> are the preview files the downloader hands out.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace UtilsCLI
{
    internal class WorkshopStore
    {
        public WorkshopStore()
        {
            Root = Environment.GetEnvironmentVariable("STEAM_STANDIN_DIR");
            if (string.IsNullOrEmpty(Root)) Root = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "steam");
        }

        public string Root { get; private set; }
        public bool IsRunning { get { return Directory.Exists(Root); } }
        private string ItemsDir { get { return Path.Combine(Root, "items"); } }

        public string ItemDir(ulong id)
        {
            return Path.Combine(ItemsDir, id.ToString());
        }

        public bool Exists(ulong id)
        {
            return File.Exists(Path.Combine(ItemDir(id), "item.txt"));
        }

        public IEnumerable<ulong> Ids()
        {
            return Directory.Exists(ItemsDir)
                ? Directory.EnumerateDirectories(ItemsDir).Select(Path.GetFileName).Select(n => ulong.TryParse(n, out var id) ? id : 0).Where(Exists)
                : Enumerable.Empty<ulong>();
        }

        public Dictionary<string, string> Account()
        {
            var account = ReadValues(Path.Combine(Root, "account.txt"));
            if (!account.ContainsKey("name")) account["name"] = Environment.UserName;
            if (!account.ContainsKey("id")) account["id"] = "0";
            return account;
        }

        public Dictionary<string, string> Read(ulong id)
        {
            return ReadValues(Path.Combine(ItemDir(id), "item.txt"));
        }

        public void Write(ulong id, Dictionary<string, string> values)
        {
            Directory.CreateDirectory(ItemDir(id));
            File.WriteAllLines(Path.Combine(ItemDir(id), "item.txt"), values.Select(kv => kv.Key + "=" + kv.Value.Replace("\n", " ")));
        }

        public ulong NewId()
        {
            return Ids().DefaultIfEmpty(1000ul).Max() + 1;
        }

        /// <summary>
        /// Replaces the item's content with a copy of the folder and appends the change note.
        /// </summary>
        public void Upload(ulong id, string contentPath, string changeNote)
        {
            var target = Path.Combine(ItemDir(id), "content");
            if (Directory.Exists(target)) Directory.Delete(target, true);
            foreach (var file in Directory.EnumerateFiles(contentPath, "*", SearchOption.AllDirectories))
            {
                var copy = Path.Combine(target, file.Substring(contentPath.Length).TrimStart(Path.DirectorySeparatorChar, '\\'));
                Directory.CreateDirectory(Path.GetDirectoryName(copy));
                File.Copy(file, copy);
            }
            Directory.CreateDirectory(target);
            File.AppendAllText(Path.Combine(ItemDir(id), "changenotes.txt"), (changeNote ?? "") + Environment.NewLine);
        }

        public void Delete(ulong id)
        {
            Directory.Delete(ItemDir(id), true);
        }

        public ulong ContentSize(ulong id)
        {
            var content = Path.Combine(ItemDir(id), "content");
            return Directory.Exists(content) ? Utils.IO.FileSystemUtils.MeasureDirectory(content).Size : 0;
        }

        private static Dictionary<string, string> ReadValues(string path)
        {
            var values = new Dictionary<string, string>();
            if (!File.Exists(path)) return values;
            foreach (var line in File.ReadAllLines(path))
            {
                var i = line.IndexOf('=');
                if (i > 0) values[line.Substring(0, i).Trim()] = line.Substring(i + 1).Trim();
            }
            return values;
        }
    }
}
