using System;
using System.Diagnostics;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using LibCommon.Extension_methods;
using Logger = LibCommon.Logger;

[assembly: InternalsVisibleTo("Tests")]

namespace Launcher
{
    internal static class Program
    {
        /// <summary>Set by the /mount switch: mount the work drive at start even if settings.ini says not to.</summary>
        internal static bool MountProjectDrive;

        private static bool _exiting;

        [STAThread]
        private static void Main(string[] args)
        {
            LibCommon.Main.Init("Launcher", Config.ToolsPath, "");
            MountProjectDrive = args.Any(a => a.Clean() == "/mount");
            Config.Update();

            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new Forms.Main());
        }

        /// <summary>Ends the program once; the main window's FormClosing calls it again while it closes.</summary>
        internal static void Exit(string reason)
        {
            if (_exiting) return;
            _exiting = true;
            Logger.Log.Info($"Exit ({reason})");
            Application.Exit();
        }

        /// <summary>Asks a Yes/No question with its details below it; true for Yes.</summary>
        internal static bool UserAnswer(string question, string[] details)
        {
            var text = string.Join(Environment.NewLine, new[] { question, "" }.Concat(details));
            return MessageBox.Show(text, Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes;
        }

        /// <summary>Starts a new launcher with the same arguments, then ends this one.</summary>
        internal static void RestartApp(string reason)
        {
            Logger.Log.Info(reason);
            Process.Start(Application.ExecutablePath, string.Join(" ", Environment.GetCommandLineArgs().Skip(1)));
            Exit("Restart");
        }
    }
}
