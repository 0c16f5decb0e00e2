using System;
using System.IO;
using log4net;

namespace AddonBuilder.Tasks
{
    /// <summary>
    /// Signs the packed addon with the private key: DSSignFile writes
    /// "&lt;pbo&gt;.&lt;key name&gt;.bisign" beside the pbo.
    /// </summary>
    class SignPBOTask : ProcessBuildTask
    {
        private static readonly ILog UserLogger = LogManager.GetLogger("user");

        public string PboPath { get; private set; }
        public string PrivateKeyPath { get; private set; }

        public SignPBOTask(string dsSignFileExe, string pboPath, string privateKeyPath) : base(dsSignFileExe)
        {
            if (string.IsNullOrEmpty(pboPath)) throw new ArgumentException("pboPath");
            if (!File.Exists(privateKeyPath)) throw new ArgumentException("private key file does not exist", "privateKeyPath");
            PboPath = pboPath;
            PrivateKeyPath = privateKeyPath;
        }

        protected override BuildTaskResult<int> ExecuteImpl(object state)
        {
            UserLogger.InfoFormat("Signing \"{0}\" ...", PboPath);
            ProcessStartInfo.Arguments = $@"""{PrivateKeyPath}"" ""{PboPath}""";
            var result = StartProcess();
            PrintErrors(result);
            UserLogger.Info("Done.");
            return result;
        }
    }
}
