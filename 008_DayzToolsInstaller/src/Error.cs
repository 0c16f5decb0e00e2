using System;
using static LibCommon.Logger;

namespace DayzToolsInstaller
{
    /// <summary>What stops an install or removal; Throw logs it and ends the job by throwing.</summary>
    internal class Error : Exception
    {
        internal enum Type
        {
            GenericError,
            GameDirectoryIsNullOrEmpty,
            GameDirNotADirectory,
            GameVersionIsNullOrEmpty,
            WbNoInstallFile
        }

        internal Type Kind { get; }

        private Error(Type kind) : base(kind.ToString())
        {
            Kind = kind;
        }

        internal static void Throw(Type type)
        {
            Log.Error($"Error: {type}");
            throw new Error(type);
        }
    }
}
