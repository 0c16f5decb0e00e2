/*
 * Runs the WPF desktop application. The constructor logs a startup banner, enforces a single
 * running instance, passes one id to two helpers, and hooks process-wide handlers that log stray
 * exceptions. On startup, a prerequisite check reads the registry. Only if it passes is the main
 * window created and shown; otherwise a warning listing the missing runtimes appears and the app
 * shuts down. User settings are saved on exit.
 */
using System.Configuration;
using System.Text;
using System.Windows;
using System.Windows.Threading;

using SharedResources;
using Utils;
using Utils.Steam;

using log4net;

namespace Publisher
{
    /// <summary>
    /// Interaction logic for App.xaml
    /// </summary>
    public partial class App : ApplicationBase
    {
        public App() : base("DayZ Publisher", "bis_dayzpublisher")
        {
            // Hooked in the constructor so settings are saved on every exit, including the
            // shutdown after a failed prerequisite check.
            Exit += App_Exit;

            // The blank entries set this run's log output apart from earlier lines.
            Logger.Info("");
            Logger.Info("");
            Logger.Info("");
            Logger.Info("WELCOME TO DAYZ PUBLISHER");
            Logger.InfoFormat("Version: {0}", this.GetVersion());

            EnsureOneInstance();
            // Both calls receive the same id, so keep them in step when changing it.
            Helpers.ForceSteamAppId(221100);
            new AppIdHelper().Load(221100);

            System.AppDomain.CurrentDomain.UnhandledException += HandleUnhandledException;
            System.Threading.Tasks.TaskScheduler.UnobservedTaskException += HandleUnobservedException;
        }

        private void HandleUnobservedException(object sender, System.Threading.Tasks.UnobservedTaskExceptionEventArgs e)
        {
            Logger.Error(e.Exception);
        }

        private void HandleUnhandledException(object sender, System.UnhandledExceptionEventArgs e)
        {
            // Cancellation exceptions are dropped silently; every other exception object is
            // logged.
            if (e.ExceptionObject is System.Threading.Tasks.TaskCanceledException || e.ExceptionObject is System.OperationCanceledException)
            {
                return;
            }

            Logger.Error(e.ExceptionObject);
        }

        protected override void OnStartup(StartupEventArgs e)
        {
            base.OnStartup(e);

            // On failure the check has already shown its message and requested shutdown, so
            // returning here skips creating the main window.
            if (!CheckPrerequirementsUI())
            {
                return;
            }

            MainWindow = new MainWindow();
            MainWindow.Show();
        }

        private static bool CheckPrerequirementsUI()
        {
            PrerequirementsVerifier prerequirementsVerifier = new PrerequirementsVerifier(new WindowsRegistryReader());
            PrerequirementsStatus prerequirementsStatus = prerequirementsVerifier.DetectPrerequirements();


            // This flag alone decides the result; the two per-version flags below only choose
            // which runtimes the message lists.
            if (prerequirementsStatus.IsVisualCRuntimeOk)
            {
                return true;
            }

            StringBuilder textCombiner = new StringBuilder();
            textCombiner.AppendLine(Strings.MissingPrerequirements_Body_BeforeList);

            if (!prerequirementsStatus.VisualCRuntime2010_X86_Installed)
            {
                textCombiner.Append("- ").AppendLine(Strings.VcRedist2010X86);
            }

            if (!prerequirementsStatus.VisualCRuntime2013_X86_Installed)
            {
                textCombiner.Append("- ").AppendLine(Strings.VcRedist2013X86);
            }

            // A missing key yields null, which string.Format renders as empty text.
            string troubleshootingUrl = ConfigurationManager.AppSettings["PrerequirementsTroubleshootingUrl"];
            textCombiner.AppendLine().AppendLine(string.Format(Strings.MissingPrerequirements_Body_AfterList, troubleshootingUrl));

            MessageBox.Show(textCombiner.ToString(), Strings.MissingPrerequirements_Caption, MessageBoxButton.OK, MessageBoxImage.Warning);

            Current.Shutdown();
            return false;
        }

        private void App_Exit(object sender, ExitEventArgs e)
        {
            Properties.Settings.Default.Save();
        }
    }
}
