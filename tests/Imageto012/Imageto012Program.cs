/*
 * Sets up, and later restores, the process-wide state the ImageToPAA form reads, and provides
 * helpers that reach into its private controls by reflection. Imageto012Program changes four
 * things in its constructor: the runtime's main arguments, the working folder, PATH and an HKCU
 * options node. Dispose puts all four back and removes the temp folder, where Image writes small
 * picture files. Pump runs the message loop so handlers can run between steps. Imageto012Dialogs
 * runs a queue of actions, one for each modal window as it appears, from a timer on the calling
 * thread.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Win32;
using imageToPAA;

namespace Tests.Imageto012
{
    /// <summary>
    /// Starts 012 as ./start does: the program's path is install/ImageToPAA/ImageToPAAGui.exe (so its start-up
    /// check finds the converter beside it), the working folder is that folder, and install/TexView2 is on PATH.
    /// The options node in HKCU starts empty; files go in a temp folder. Dispose puts everything back.
    /// </summary>
    internal sealed class Imageto012Program : IDisposable
    {
        /// <summary>
        /// A Mono runtime function resolved inside the running process; it sets the arguments the
        /// runtime reports for the program, including the program's own path.
        /// </summary>
        [DllImport("__Internal")]
        private static extern int mono_runtime_set_main_args(int argc, string[] argv);

        internal const string Node = @"Software\selrovel interactive\Dayz Tools\ImageToPAA";
        /// <summary>
        /// Three folders above the test assembly, then install.
        /// </summary>
        internal static readonly string Install = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(typeof(Imageto012Program).Assembly.Location), "..", "..", "..", "install"));
        internal static readonly string Folder = Path.Combine(Install, "ImageToPAA");

        /// <summary>
        /// These three values are captured at construction so Dispose can restore them.
        /// </summary>
        private readonly string[] args = Environment.GetCommandLineArgs();
        private readonly string cwd = Environment.CurrentDirectory;
        private readonly string path = Environment.GetEnvironmentVariable("PATH");
        private readonly List<Form> forms = new List<Form>();
        internal readonly string Temp = Path.Combine(Path.GetTempPath(), "imageto012-" + Guid.NewGuid().ToString("N"));

        internal Imageto012Program(string programFolder = null)
        {
            // Only a program path is passed, with no arguments; a different programFolder moves
            // the reported exe but not the working folder.
            mono_runtime_set_main_args(1, new[] { Path.Combine(programFolder ?? Folder, "ImageToPAAGui.exe") });
            Environment.CurrentDirectory = Folder;
            Environment.SetEnvironmentVariable("PATH", Path.Combine(Install, "TexView2") + Path.PathSeparator + path);
            // false means no error if the node is missing, so every run starts with no options
            // node.
            Registry.CurrentUser.DeleteSubKeyTree(Node, false);
            Directory.CreateDirectory(Temp);
            // The logger is set up once per process and reused by later instances.
            if (Logger.Log == null) Logger.Setup();
        }

        public void Dispose()
        {
            // Forms a test has already closed and disposed are skipped.
            foreach (Form form in forms.Where(f => !f.IsDisposed)) form.Dispose();
            mono_runtime_set_main_args(args.Length, args);
            Environment.CurrentDirectory = cwd;
            Environment.SetEnvironmentVariable("PATH", path);
            Registry.CurrentUser.DeleteSubKeyTree(Node, false);
            Directory.Delete(Temp, true);
        }

        /// <summary>The main window, shown and loaded, with its timer run once.</summary>
        internal formMain Open()
        {
            formMain form = new formMain();
            // The form is tracked so Dispose can dispose it if the test leaves it open.
            forms.Add(form);
            form.Show();
            Pump(300);
            return form;
        }

        internal static void Pump(int milliseconds)
        {
            // The deadline uses wall-clock time; DoEvents runs pending messages and timer ticks,
            // with 10 ms sleeps between rounds, so the loop can run slightly past the requested
            // time.
            DateTime end = DateTime.Now.AddMilliseconds(milliseconds);
            while (DateTime.Now < end)
            {
                Application.DoEvents();
                Thread.Sleep(10);
            }
        }

        internal static T Get<T>(object owner, string field)
        {
            // Looks up the field on the runtime type, public or not; an unknown name makes
            // GetField return null and this throw a NullReferenceException.
            return (T)owner.GetType().GetField(field, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(owner);
        }

        internal static void Click(object owner, string field)
        {
            object item = Get<object>(owner, field);
            // Menu items are clicked as ToolStripItems; anything else must be a Button, or the
            // cast throws.
            if (item is ToolStripItem menu) menu.PerformClick(); else ((Button)item).PerformClick();
        }

        /// <summary>Raises a control's event the way a user's input does, through its protected On... method.</summary>
        internal static void Raise(Control control, string onEvent, EventArgs e)
        {
            // The method is chosen by the exact runtime type of e, so the EventArgs subclass
            // passed in must match the parameter of the On... method.
            control.GetType().GetMethod(onEvent, BindingFlags.Instance | BindingFlags.NonPublic, null, new[] { e.GetType() }, null)
                .Invoke(control, new object[] { e });
        }

        internal static ListView Table(formMain form) => Get<ListView>(form, "fileTable");

        internal static string[] Names(formMain form) => Table(form).Items.Cast<ListViewItem>().Select(i => i.Text).ToArray();

        internal string Image(string name, int width, int height)
        {
            string file = Path.Combine(Temp, name);
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            // The extension test is case-sensitive, so a name ending in .TGA is written as PNG
            // data.
            if (file.EndsWith(".tga"))
            {
                // An uncompressed TGA with 24-bit pixels: an 18-byte header followed by width ×
                // height × 3 zero bytes, so a 4 × 4 image is 66 bytes.
                byte[] tga = new byte[18 + width * height * 3];
                tga[2] = 2;
                // The 16-bit width and height go at offsets 12 and 14.
                BitConverter.GetBytes((ushort)width).CopyTo(tga, 12);
                BitConverter.GetBytes((ushort)height).CopyTo(tga, 14);
                tga[16] = 24;
                File.WriteAllBytes(file, tga);
            }
            else
            {
                using (Bitmap bitmap = new Bitmap(width, height))
                    bitmap.Save(file, file.EndsWith(".jpg") ? ImageFormat.Jpeg : ImageFormat.Png);
            }
            return file;
        }

        /// <summary>Waits for a stand-in's log beside it to get a line.</summary>
        internal static string[] Log(string file)
        {
            // Waits up to 300 rounds of 20 ms for the file, then 100 ms more so the writer can
            // finish; if the file never appears, ReadAllLines throws.
            for (int i = 0; i < 300 && !File.Exists(file); i++) Pump(20);
            Pump(100);
            return File.ReadAllLines(file);
        }
    }

    /// <summary>
    /// Answers the modal windows the program opens while a test drives it, as a user would: a timer on the test's
    /// thread hands each new modal window to the next step and records its caption.
    /// </summary>
    internal sealed class Imageto012Dialogs : IDisposable
    {
        /// <summary>
        /// A WinForms timer ticks on the thread that created it, so it keeps running inside a modal
        /// dialog's message loop.
        /// </summary>
        private readonly System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 50 };
        private readonly Queue<Action<Form>> steps;
        /// <summary>
        /// Dialogs that have already had a step are remembered, so no window is answered twice.
        /// </summary>
        private readonly HashSet<Form> handled = new HashSet<Form>();
        internal readonly List<string> Captions = new List<string>();

        internal Imageto012Dialogs(params Action<Form>[] steps)
        {
            this.steps = new Queue<Action<Form>>(steps);
            timer.Tick += (s, e) =>
            {
                // Picks the last open form that is modal, visible, not disposed and not yet
                // handled; with nested dialogs, that is the newest one.
                Form dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && f.Visible && !f.IsDisposed && !handled.Contains(f));
                // Once the queue is empty, later dialogs are left alone, and the timer keeps
                // ticking with nothing to do until Dispose.
                if (dialog == null || this.steps.Count == 0) return;
                handled.Add(dialog);
                // The caption is recorded before the step runs, because the step may close the
                // dialog.
                Captions.Add(dialog.Text);
                this.steps.Dequeue()(dialog);
            };
            timer.Start();
        }

        /// <summary>
        /// Finds the first button anywhere in the dialog's control tree whose text, with '&amp;'
        /// removed, matches; if none matches, First throws.
        /// </summary>
        internal static Action<Form> Answer(string button) => dialog => Buttons(dialog).First(b => b.Text.Replace("&", "") == button).PerformClick();

        private static IEnumerable<Button> Buttons(Control parent) =>
            parent.Controls.Cast<Control>().SelectMany(c => (c is Button b ? new[] { b } : Enumerable.Empty<Button>()).Concat(Buttons(c)));

        public void Dispose()
        {
            // Stops further ticks, and any unused steps are dropped.
            timer.Dispose();
        }
    }
}
