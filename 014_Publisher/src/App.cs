namespace Publisher
{
    using System;
    using System.Configuration;
    using System.Linq;
    using System.Text;
    using System.Threading.Tasks;
    using System.Windows;
    using Properties;
    using SharedResources;
    using Utils;
    using Utils.Steam;
    using MessageBox = System.Windows.MessageBox;

    /// <summary>
    /// Interaction logic for App.xaml
    /// </summary>
    public partial class App
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="App" /> class.
        /// </summary>
        public App()
            : base("Arma 3 Publisher", "bis_arma3publisher")
        {
            // Exit runs on every normal shutdown, including the Current.Shutdown call in the
            // prerequisite check, so settings are saved on that path as well.
            Exit += App_Exit;

            Logger.Info(string.Empty);
            Logger.Info(string.Empty);
            Logger.Info(string.Empty);
            Logger.Info("WELCOME TO ARMA 3 PUBLISHER");
            Logger.InfoFormat("Version: {0}", this.GetVersion());

            EnsureOneInstance();

            // Both calls must use the same ID, so change them together.
            Helpers.ForceSteamAppId(107410);
            new AppIdHelper().Load(107410);

            // These handlers are attached only after the steps above, so an exception thrown
            // earlier in the constructor is not logged by them.
            AppDomain.CurrentDomain.UnhandledException += HandleUnhandledException;
            TaskScheduler.UnobservedTaskException += HandleUnobservedException;
        }

        /// <summary>
        /// Handles unobserved exception that may not be catched.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="UnobservedTaskExceptionEventArgs"/> instance containing the event data.</param>
        private void HandleUnobservedException(object sender, UnobservedTaskExceptionEventArgs e)
        {
            // The exception is only logged and is not marked observed.
            this.Logger.Error(e.Exception);
        }

        /// <summary>
        /// Handles unhandled exceptions of the application domain.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="UnhandledExceptionEventArgs"/> instance containing the event data.</param>
        void HandleUnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            // ignore cancelation exceptions that are valid cases
            if (e.ExceptionObject is TaskCanceledException || e.ExceptionObject is OperationCanceledException)
            {
                // Returning does not keep the process alive after an unhandled exception. It only
                // keeps cancellations out of the log.
                return;
            }

            this.Logger.Error(e.ExceptionObject);
        }

        /// <summary>
        /// Raises the <see cref="E:System.Windows.Application.Startup"/> event.
        /// </summary>
        /// <param name="e">A <see cref="T:System.Windows.StartupEventArgs"/> that contains the event data.</param>
        protected override void OnStartup(StartupEventArgs e)
        {
            base.OnStartup(e);
            // On failure the check has already shown the message and requested shutdown, so no
            // main window is created.
            if (!CheckPrerequirementsUI())
            {
                return;
            }
            MainWindow = new MainWindow();
            MainWindow.Show();
        }

        private static bool CheckPrerequirementsUI()
        {
            IRegistryReader reader = new WindowsRegistryReader();
            PrerequirementsVerifier verifier = new PrerequirementsVerifier(reader);
            PrerequirementsStatus status = verifier.DetectPrerequirements();

            // Only this combined flag decides. If it is false while both per-version flags report
            // installed, the message has an empty list.
            if (status.IsVisualCRuntimeOk)
            {
                return true;
            }

            StringBuilder text = new StringBuilder();
            text.AppendLine(Strings.MissingPrerequirements_Body_BeforeList);
            
            if (!status.VisualCRuntime2010_X86_Installed)
            {
                text.Append("- ").AppendLine(Strings.VcRedist2010X86);
            }

            if (!status.VisualCRuntime2013_X86_Installed)
            {
                text.Append("- ").AppendLine(Strings.VcRedist2013X86);
            }
            
            // If the key is absent, url is null and string.Format inserts nothing in its place.
            string url = ConfigurationManager.AppSettings["PrerequirementsTroubleshootingUrl"];
            text.AppendLine().AppendLine(string.Format(Strings.MissingPrerequirements_Body_AfterList, url));

            MessageBox.Show(text.ToString(), Strings.MissingPrerequirements_Caption, MessageBoxButton.OK, MessageBoxImage.Exclamation);
            // The caller returns on false, so the main window is never created during this
            // shutdown.
            Current.Shutdown();

            return false;
        }

        /// <summary>
        /// Handles the Exit event of the App control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="ExitEventArgs"/> instance containing the event data.</param>
        private void App_Exit(object sender, ExitEventArgs e)
        {
            Settings.Default.Save();
        }
    }
}
