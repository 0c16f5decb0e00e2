using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Microsoft.Win32;
using Sound;
using SoundTools;
using Xunit;

namespace SoundTools019
{
    /// <summary>
    /// 019 Sound Tools. formMain_Load holds the licence check, which refuses here, so the tests build
    /// formMain and drive its handlers from where the check would let it start (optWAV ticked, as Load does).
    /// Dialogs the handlers open are answered from a timer that ticks in the dialog's own loop.
    /// </summary>
    public class SoundTools019Tests : IDisposable
    {
        const BindingFlags Any = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static;
        static readonly Assembly App = typeof(formMain).Assembly;
        static readonly string Install = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "install"));
        const string ParamNode = @"Software\Selrovel Interactive";

        readonly string dir = Path.Combine(Path.GetTempPath(), "st019-" + Guid.NewGuid().ToString("N"));
        readonly log4net.ILog oldLog = LibCommon.Logger.Log;
        readonly string oldWorkDirectory = (string)Static("Program", "WorkDirectory");

        public SoundTools019Tests()
        {
            Directory.CreateDirectory(dir);
            if (LibCommon.Logger.Log == null) LibCommon.Logger.Log = log4net.LogManager.GetLogger("SoundTools019");
            SetStatic("Program", "WorkDirectory", Path.Combine(Install, "Audio"));
            Call(Activator.CreateInstance(App.GetType("SoundTools.Utils.param"), true), "init"); // as config.Init does at start
        }

        public void Dispose()
        {
            forms.ForEach(f => f.Dispose());
            LibCommon.Logger.Log = oldLog;
            SetStatic("Program", "WorkDirectory", oldWorkDirectory);
            SetStatic("formMain", "ApplicationState", Enum.ToObject(App.GetType("SoundTools.formMain+appState"), 0));
            SetStatic("formMain", "currentSound", null);
            Registry.CurrentUser.DeleteSubKeyTree(ParamNode, false);
            Directory.Delete(dir, true);
        }

        // ---- helpers ----

        static object Static(string type, string name) => App.GetType("SoundTools." + type).GetField(name, Any).GetValue(null);
        static void SetStatic(string type, string name, object value) => App.GetType("SoundTools." + type).GetField(name, Any).SetValue(null, value);
        static T Field<T>(object o, string name) => (T)o.GetType().GetField(name, Any).GetValue(o);
        static object Call(object o, string name, params object[] args) => o.GetType().GetMethod(name, Any).Invoke(o, args);
        static void Handler(object o, string name, EventArgs e = null) => Call(o, name, o, e ?? EventArgs.Empty);
        static object Saved(string key) => Registry.GetValue(@"HKEY_CURRENT_USER\" + ParamNode + @"\Sound Tools", key, null);

        readonly System.Collections.Generic.List<formMain> forms = new System.Collections.Generic.List<formMain>();

        formMain NewForm()
        {
            var form = new formMain();
            forms.Add(form);
            Field<RadioButton>(form, "optWAV").Checked = true;
            Assert.NotEqual(IntPtr.Zero, Table(form).Handle); // Mono's ListView keeps no selection without a handle
            return form;
        }

        static ListView Table(formMain form) => Field<ListView>(form, "fileTable");
        static ListViewItem Row(formMain form, string name) => Table(form).Items.Cast<ListViewItem>().Single(i => i.Text == name);

        /// <summary>A PCM WAV file: an optional LIST chunk before 'fmt ', then a short data chunk.</summary>
        string Wav(string relative, short channels, int rate = 22050, bool listFirst = false)
        {
            var path = Path.Combine(dir, relative);
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            var body = new MemoryStream();
            var w = new BinaryWriter(body);
            w.Write(Encoding.ASCII.GetBytes("WAVE"));
            if (listFirst) { w.Write(Encoding.ASCII.GetBytes("LIST")); w.Write(5); w.Write(Encoding.ASCII.GetBytes("INFOx")); w.Write((byte)0); }
            w.Write(Encoding.ASCII.GetBytes("fmt ")); w.Write(16); w.Write((short)1); w.Write(channels); w.Write(rate);
            w.Write(rate * channels * 2); w.Write((short)(channels * 2)); w.Write((short)16);
            w.Write(Encoding.ASCII.GetBytes("data")); w.Write(8); w.Write(new byte[8]);
            w.Flush();
            File.WriteAllBytes(path, Encoding.ASCII.GetBytes("RIFF").Concat(BitConverter.GetBytes((int)body.Length)).Concat(body.ToArray()).ToArray());
            return path;
        }

        /// <summary>Runs act on the next modal dialog, from a timer that ticks inside that dialog's loop.</summary>
        static void OnDialog(Action<Form> act)
        {
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                var dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal);
                if (dialog == null) return;
                timer.Stop();
                act(dialog);
            };
            timer.Start();
        }

        static void Press(Form dialog, string text)
        {
            var button = Controls(dialog).OfType<Button>().First(b => b.Text.Replace("&", "") == text);
            button.PerformClick();
        }

        static System.Collections.Generic.IEnumerable<Control> Controls(Control c) =>
            c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(Controls(x)));

        static void Drop(formMain form, params string[] paths) =>
            Handler(form, "fileTable_DragDrop", new DragEventArgs(new DataObject(DataFormats.FileDrop, paths), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy));

        void RunFiles(formMain form, string answer = "Yes")
        {
            OnDialog(d => Press(d, answer));
            Handler(form, "btnValidate_Click");
        }

        // ---- job 1: add WAV files ----

        [Fact]
        public void SourceDirectoryScan_TopOrAllDirectories_WithChannelsFromTheHeader()
        {
            Wav("mono.wav", 1);
            Wav(@"sub/stereo.wav", 2);
            File.WriteAllText(Path.Combine(dir, "notes.txt"), "not a sound");
            var form = NewForm();

            Call(form, "ScanFolder", dir);
            Assert.Equal(new[] { "mono" }, Table(form).Items.Cast<ListViewItem>().Select(i => i.Text));
            Assert.Equal("1", Row(form, "mono").SubItems[4].Text);

            Field<CheckBox>(form, "optSubDirs").Checked = true;
            Call(form, "ScanFolder", dir);
            Assert.Equal(2, Table(form).Items.Count);
            Assert.Equal("2", Row(form, "stereo").SubItems[4].Text);
            Assert.True(Row(form, "stereo").Checked);
        }

        [Fact]
        public void DragAndDrop_AddsFilesAndFolders_SkipsOtherFilesAndDuplicates()
        {
            var a = Wav("a.wav", 2);
            Wav(@"folder/b.wav", 1);
            var other = Path.Combine(dir, "c.wss");
            File.WriteAllText(other, "WSS stand-in\n");
            var form = NewForm();

            Drop(form, a, other, Path.Combine(dir, "folder"), a);

            Assert.Equal(new[] { "a", "b" }, Table(form).Items.Cast<ListViewItem>().Select(i => i.Text));
            Assert.Equal("2", Row(form, "a").SubItems[4].Text);
            Assert.Equal(Path.GetFullPath(a), Row(form, "a").SubItems[2].Text);
        }

        [Fact]
        public void WavHeader_ChannelsAfterOtherChunks_AndEmptyFormatForOtherFiles()
        {
            var format = WAVFile.GetAudioFormat(Wav("list.wav", 2, 44100, listFirst: true));
            Assert.Equal(2, format.NumChannels);
            Assert.Equal(44100, format.SampleRateHz);
            Assert.Equal(16, format.BitsPerSample);

            var text = Path.Combine(dir, "t.wav");
            File.WriteAllText(text, "RIFF");
            Assert.Equal(0, WAVFile.GetAudioFormat(text).NumChannels);
            Assert.Equal(0, WAVFile.GetAudioFormat(Path.Combine(dir, "missing.wav")).NumChannels);
        }

        // ---- job 2: manage the list ----

        [Fact]
        public void ManageList_SelectInvertCheckUncheckDeleteAndReset()
        {
            var form = NewForm();
            Drop(form, Wav("a.wav", 1), Wav("b.wav", 1), Wav("c.wav", 1));
            var items = Table(form).Items.Cast<ListViewItem>().ToArray();

            Handler(form, "uncheckAllToolStripMenuItem_Click");
            Assert.All(items, i => Assert.False(i.Checked));
            Handler(form, "checkAllToolStripMenuItem_Click");
            Assert.All(items, i => Assert.True(i.Checked));

            Handler(form, "selectAllToolStripMenuItem_Click");
            Assert.All(items, i => Assert.True(i.Selected));
            items[1].Selected = false;
            Handler(form, "invertSelectionToolStripMenuItem_Click");
            Assert.Equal(new[] { false, true, false }, items.Select(i => i.Selected));

            Handler(form, "fileTable_KeyDown", new KeyEventArgs(Keys.Delete));
            Assert.Equal(new[] { "a", "c" }, Table(form).Items.Cast<ListViewItem>().Select(i => i.Text));

            Handler(form, "resetList_Click");
            Assert.Empty(Table(form).Items);
        }

        // ---- job 3: process files ----

        [Fact]
        public void ProcessFiles_ConvertsCheckedRowsWithTheOptions_IntoTheDestination()
        {
            var dest = Directory.CreateDirectory(Path.Combine(dir, "out")).FullName;
            var form = NewForm();
            Drop(form, Wav("a.wav", 1), Wav("b.wav", 2), Wav("skip.wav", 1), Wav("kept.wav", 1));
            Row(form, "skip").Checked = false;
            // Without the override option an existing result stays as it is.
            File.WriteAllText(Path.Combine(dest, "kept.wss"), "old");
            Field<CheckBox>(form, "optOverride").Checked = false;
            Field<ComboBox>(form, "optCompression").SelectedIndex = 1;
            Field<CheckBox>(form, "optStereo").Checked = true;
            Field<TextBox>(form, "optDestDir").Text = dest;
            Field<CheckBox>(form, "optDest").Checked = true;

            RunFiles(form);

            var wss = File.ReadAllBytes(Path.Combine(dest, "b.wss"));
            Assert.StartsWith("WSS stand-in -d8 -stereo\n", Encoding.ASCII.GetString(wss));
            Assert.True(File.Exists(Path.Combine(dest, "a.wss")));
            Assert.False(File.Exists(Path.Combine(dir, "a.wss")));
            Assert.False(File.Exists(Path.Combine(dest, "skip.wss")));
            Assert.Equal("old", File.ReadAllText(Path.Combine(dest, "kept.wss")));
            Assert.Equal(Color.DarkGreen, Row(form, "a").SubItems[0].ForeColor);
            Assert.False(Row(form, "a").Checked);
            Assert.Equal("Process files", Field<Button>(form, "btnValidate").Text.Replace("&", ""));
        }

        [Fact]
        public void ProcessFiles_SecondClickCancelsAfterTheCurrentFile()
        {
            var form = NewForm();
            Drop(form, Wav("a.wav", 1), Wav("b.wav", 1), Wav("c.wav", 1));
            OnDialog(d =>
            {
                Press(d, "Yes");
                var cancel = new Timer { Interval = 20 };
                cancel.Tick += (s, e) => { cancel.Stop(); Handler(form, "btnValidate_Click"); };
                cancel.Start();
            });
            Handler(form, "btnValidate_Click");

            Assert.Contains("User cancel", Field<RichTextBox>(form, "stdoutBox").Text);
            Assert.False(File.Exists(Path.Combine(dir, "c.wss")));
            Assert.True(Row(form, "c").Checked);
        }

        [Fact]
        public void ProcessFiles_AnsweringNo_LeavesTheNextClickAFreshRun()
        {
            var form = NewForm();
            Drop(form, Wav("a.wav", 1));

            RunFiles(form, "No");
            Assert.False(File.Exists(Path.Combine(dir, "a.wss")));

            RunFiles(form);
            Assert.True(File.Exists(Path.Combine(dir, "a.wss")));
        }

        [Fact]
        public void ProcessFiles_ConverterThatCannotStart_MarksRowsFailed()
        {
            SetStatic("Program", "WorkDirectory", dir);
            var form = NewForm();
            Drop(form, Wav("a.wav", 1), Wav("b.wav", 1));

            RunFiles(form);

            Assert.All(Table(form).Items.Cast<ListViewItem>(), i => Assert.Equal(Color.DarkRed, i.SubItems[0].ForeColor));
            Assert.Contains("Failed to convert 2 file(s)", Field<RichTextBox>(form, "stdoutBox").Text);
        }

        // ---- job 4: play sound ----

        [Fact]
        public void PlaySound_StartsTheConverterWithPlay()
        {
            var tools = Directory.CreateDirectory(Path.Combine(dir, "Audio")).FullName;
            File.Copy(Path.Combine(Install, "Audio", "WAVToWSS.exe"), Path.Combine(tools, "WAVToWSS.exe"));
            SetStatic("Program", "WorkDirectory", tools);
            var sound = Wav("a.wav", 1);
            SetStatic("formMain", "currentSound", sound);

            Handler(NewForm(), "playSoundToolStripMenuItem_Click");

            var log = Path.Combine(tools, "WAVToWSS.log");
            var until = DateTime.Now.AddSeconds(30);
            while (!File.Exists(log) && DateTime.Now < until) System.Threading.Thread.Sleep(100);
            Assert.Equal(string.Format("-play {0}", sound), File.ReadAllText(log).Trim());
        }

        // ---- job 5: details ----

        [Fact]
        public void ShowDetails_ShowsTheClickedSoundsFormat()
        {
            var sound = Wav("a.wav", 2, 44100);
            SetStatic("formMain", "currentSound", sound);
            string channels = null, rate = null, title = null;
            OnDialog(d =>
            {
                title = d.Text;
                channels = Field<Label>(d, "dataChannels").Text;
                rate = Field<Label>(d, "dataSampleRate").Text;
                d.Close();
            });

            Handler(NewForm(), "showDetailsToolStripMenuItem_Click");

            Assert.Equal("Details: a.wav", title);
            Assert.Equal("2", channels);
            Assert.Equal("44100 Hz", rate);
        }

        // ---- job 6: options in the registry ----

        [Fact]
        public void Options_AreSavedOnceTheFormIsReady()
        {
            var form = NewForm();
            Field<CheckBox>(form, "optStereo").Checked = false;
            Assert.Null(Saved("optStereo"));

            form.GetType().GetField("bFormReady", Any).SetValue(form, true);
            Field<CheckBox>(form, "optStereo").Checked = true;
            Field<CheckBox>(form, "optSubDirs").Checked = true;
            Field<ComboBox>(form, "optCompression").SelectedIndex = 1;
            Field<TextBox>(form, "optDestDir").Text = dir;
            Field<TextBox>(form, "optDestDir").Text = Path.Combine(dir, "missing");

            Assert.Equal("True", Saved("optStereo"));
            Assert.Equal("True", Saved("optSubDirs"));
            Assert.Equal("1", Saved("optCompession"));
            Assert.Equal(dir, Saved("optDestDir"));
        }

        // ---- job 7 and the licence check: the real start ----

        [Fact]
        public void Start_PassesTheRegistryCheck_ThenClosesOnTheRefusedLicence()
        {
            const string toolsKey = @"HKEY_CURRENT_USER\Software\Bohemia Interactive\arma 3 tools";
            var oldPath = Registry.GetValue(toolsKey, "path", null);
            bool hadTelviRix = Registry.LocalMachine.OpenSubKey(@"Software\TelviRix") != null;
            Registry.SetValue(toolsKey, "path", Install);
            Registry.CurrentUser.DeleteSubKeyTree(ParamNode, false);
            try
            {
                Run(Path.Combine(Install, "Patches", "registry_x64.exe"));
                var output = Run(Path.Combine(Install, "Audio", "SoundTools.exe"));

                Assert.Contains("SoundTools Started", output);
                Assert.DoesNotContain("bad installation", output);
                Assert.Null(Registry.GetValue(toolsKey, "license", null));
                Assert.Equal("True", Saved("optOverride")); // the start made the options node and stored the defaults
            }
            finally
            {
                if (oldPath == null) Registry.CurrentUser.OpenSubKey(@"Software\Bohemia Interactive\arma 3 tools", true).DeleteValue("path");
                else Registry.SetValue(toolsKey, "path", oldPath);
                if (!hadTelviRix) Registry.LocalMachine.DeleteSubKeyTree(@"Software\TelviRix", false);
            }
        }

        /// <summary>Runs a program of install/ under mono from its folder; it must end by itself.</summary>
        static string Run(string exe)
        {
            var info = new ProcessStartInfo("mono", "\"" + exe + "\"")
            {
                WorkingDirectory = Path.GetDirectoryName(exe),
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true
            };
            using (var process = System.Diagnostics.Process.Start(info))
            {
                var stderr = process.StandardError.ReadToEndAsync();
                var stdout = process.StandardOutput.ReadToEndAsync();
                bool ended = process.WaitForExit(90000);
                if (!ended) process.Kill();
                Assert.True(ended, exe + " did not end");
                return stdout.Result + stderr.Result;
            }
        }
    }
}
