/*
 * Application object for window mode. The constructor logs a welcome line and the version. On
 * startup, before any window exists, it checks for the Visual C++ 2013 x86 runtime, and only when
 * the check passes does it create and show MainWindow. When the check fails, the user sees a
 * warning that lists the missing runtime and a troubleshooting address read from app settings, and
 * the application shuts down. User settings are saved when the application exits.
 */
namespace AddonBuilder
{
    using System.Windows;
    using SharedResources;
    using System.Configuration;
    using System.Text;
    using Utils;
    using Properties;
    using MessageBox = System.Windows.MessageBox;

    /// <summary>
    ///     Interaction logic for App.xaml
    /// </summary>
    public partial class App
    {
        /// <summary>Initializes a new instance of the <see cref="App" /> class.</summary>
        public App()
            : base("Arma 3 Addon Builder", "bis_Arma3AddonbBuilder")
        {
            InitializeComponent();

            Logger.Info("WELCOME TO ARMA 3 ADDON BUILDER");
            Logger.InfoFormat("Version: {0}", this.GetVersion());
        }

        protected override void OnStartup(StartupEventArgs e)
        {
            base.OnStartup(e);

            // On failure CheckPrerequirementsUI has already asked the application to shut down, so
            // this only has to return without creating MainWindow.
            if (!CheckPrerequirementsUI())
            {
                return;
            }

            this.MainWindow = new MainWindow();
            this.MainWindow.Show();
        }

        private static bool CheckPrerequirementsUI()
        {
            var registryReader = new WindowsRegistryReader();
            var verifier = new PrerequirementsVerifier(registryReader);

            PrerequirementsStatus status = verifier.DetectPrerequirements();
            // IsVisualCRuntimeOk alone decides the outcome. The per-version flag below is read
            // only to build the message when it is false.
            if (status.IsVisualCRuntimeOk)
            {
                return true;
            }

            var sb = new StringBuilder();
            sb.AppendLine(Strings.MissingPrerequirements_Body_BeforeList);

            if (!status.VisualCRuntime2013_X86_Installed)
            {
                sb.Append("- ").AppendLine(Strings.VcRedist2013X86);
            }

            // If the appSettings key is absent this is null, and string.Format puts an empty
            // string in its place.
            var troubleshootingUrl = ConfigurationManager.AppSettings["PrerequirementsTroubleshootingUrl"];

            sb.AppendLine().AppendLine(string.Format(Strings.MissingPrerequirements_Body_AfterList, troubleshootingUrl));

            MessageBox.Show(sb.ToString(), Strings.MissingPrerequirements_Caption, MessageBoxButton.OK, MessageBoxImage.Warning);
            // Shutdown is requested here so that OnStartup only has to return false's consequence:
            // no window.
            Current.Shutdown();
            return false;
        }

        private void Application_Exit(object sender, ExitEventArgs e)
        {
            // Persists the values that the two-way settings bindings wrote into Settings.Default
            // during the session.
            Settings.Default.Save();
        }
    }
}
